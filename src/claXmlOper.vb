''' <summary>
''' Wraps one XML file loaded from disk and offers path-based reads and edits on it. The constructor
''' loads the document and keeps the file name. Readers select nodes with XPath through
''' SelectSingleNode. Editors change the in-memory document and write it back through UpdateXmlFile
''' only when their lSourFile flag is True. If loading fails, the document stays Nothing and later
''' calls return Nothing or an error message instead of throwing. Editors return "" on success, or
''' else the exception message or UpdateXmlFile's result.
''' </summary>
Public Class claXmlOper
    Public zo_Document As System.Xml.XmlDocument
    Private zc_XmlFile As String

    Public Sub New(ByVal cXmlFile As String)
        Try
            zo_Document = New System.Xml.XmlDocument
            ' With no resolver, Load does not fetch external resources such as DTDs or entities
            ' that the file refers to.
            zo_Document.XmlResolver = Nothing
            zo_Document.Load(cXmlFile)
            ' The file name is stored only after a successful load, so UpdateXmlFile writes back
            ' to the file that was read.
            zc_XmlFile = cXmlFile
        Catch ex As Exception
            ' Callers can check zo_Document for Nothing to detect a failed load; GetChilNodesVal
            ' and GetChilNodesAttr make that check themselves.
            zo_Document = Nothing
        End Try
    End Sub
    Public Function GetChilNodesVal(ByVal cParNodePath As String) As String()
        GetChilNodesVal = Nothing
        If Me.zo_Document Is Nothing Then Exit Function
        Try
            ' If the path matches nothing, lParNode is Nothing, the next line throws, and the
            ' Catch leaves the result Nothing.
            Dim lParNode As System.Xml.XmlNode = Me.zo_Document.SelectSingleNode(cParNodePath)
            Dim lChilNodes As System.Xml.XmlNodeList = lParNode.ChildNodes
            Dim nCount As Integer = lChilNodes.Count
            If nCount <= 0 Then Exit Function

            ReDim GetChilNodesVal(nCount - 1)

            For I As Integer = 0 To nCount - 1

                Dim lNod As System.Xml.XmlNode = lChilNodes.Item(I)
                ' Every child node counts here, text and comment nodes too, so the array is
                ' index-aligned with ChildNodes rather than holding elements only.
                GetChilNodesVal.SetValue(lNod.InnerText, I)

            Next
        Catch ex As Exception

        End Try
        Return GetChilNodesVal
    End Function
    Public Function GetChilNodesAttr(ByVal cParNodePath As String, ByVal cAttrName As String) As String()

        ' Exiting here returns Nothing, the function's default value.
        If Me.zo_Document Is Nothing Then Exit Function

        Dim lParNode As System.Xml.XmlNode = Me.zo_Document.SelectSingleNode(cParNodePath)

        Return GetChilNodesAttr(lParNode, cAttrName)

    End Function
    Public Function GetChilNodesAttr(ByVal oNode_par As System.Xml.XmlNode, ByVal cAttrName As String) As String()

        GetChilNodesAttr = Nothing

        ' A path that selected nothing arrives here as Nothing and yields Nothing, as does a
        ' parent with no children.
        If oNode_par Is Nothing Then Exit Function
        Try

            Dim lChilNodes As System.Xml.XmlNodeList = oNode_par.ChildNodes
            Dim nCount As Integer = lChilNodes.Count
            If nCount <= 0 Then Exit Function

            ReDim GetChilNodesAttr(nCount - 1)

            For I As Integer = 0 To nCount - 1

                Dim lNod As System.Xml.XmlNode = lChilNodes.Item(I)
                ' A child without the attribute, such as a comment, keeps Nothing in its place.
                If lNod.Attributes IsNot Nothing AndAlso lNod.Attributes(cAttrName) IsNot Nothing Then
                    GetChilNodesAttr.SetValue(lNod.Attributes(cAttrName).Value, I)
                End If

            Next
        Catch ex As Exception

        End Try
        Return GetChilNodesAttr
    End Function
    Public Function GetNodeVal(ByVal cNodPath As String) As String
        Try
            Dim lNode As System.Xml.XmlNode = zo_Document.SelectSingleNode(cNodPath)
            ' On a missing node or a failed load, the exception is swallowed and the function
            ' returns Nothing, its default value.
            GetNodeVal = lNode.InnerText
        Catch ex As Exception

        End Try
    End Function
    Public Function GetAttrVal(ByVal cNodPath As String, ByVal cAttributeName As String) As String
        Try
            Dim lNode As System.Xml.XmlNode = zo_Document.SelectSingleNode(cNodPath)
            ' A missing node or attribute throws here and falls through to the Nothing below.
            Return lNode.Attributes(cAttributeName).Value

        Catch ex As Exception

        End Try
        Return Nothing
    End Function

    Public Function GetNodPath(ByVal cParNodePath As String, ByVal nIndex As Integer) As String
        Try
            Dim lParNode As System.Xml.XmlNode = zo_Document.SelectSingleNode(cParNodePath)
            Dim lChilNodes As System.Xml.XmlNodeList = lParNode.ChildNodes
            Dim lNod As System.Xml.XmlNode = lChilNodes.Item(nIndex)

            ' Only the child's name is appended, so among siblings with the same name the returned
            ' path selects the first one. For example, ("/cfg", 2) with an item child gives
            ' "/cfg/item". A text child gives a path ending in "#text".
            GetNodPath = cParNodePath & "/" & lNod.Name

        Catch ex As Exception

        End Try
        Return GetNodPath

    End Function
    Public Function DeleNode(ByVal cNodPath As String, ByVal lSourFile As Boolean) As String
        DeleNode = ""
        Try
            Dim cParNode As String = namStrings.GetLastFgfLeft(cNodPath, "/")
            Dim lParNode As System.Xml.XmlNode = zo_Document.SelectSingleNode(cParNode)
            Dim lChilNode As System.Xml.XmlNode = zo_Document.SelectSingleNode(cNodPath)
            ' RemoveChild throws unless lChilNode is a direct child of lParNode, so the path from
            ' GetLastFgfLeft must select the target's parent. The message is then returned and
            ' nothing is removed.
            lParNode.RemoveChild(lChilNode)

            If lSourFile Then DeleNode = UpdateXmlFile()
        Catch ex As Exception
            DeleNode = ex.Message
        End Try
        Return DeleNode
    End Function

    Public Function ChangeNodeVal(ByVal cNodPath As String, ByVal cNodeVal As String, ByVal lSourFile As Boolean) As String
        Dim newNode As System.Xml.XmlNode
        ChangeNodeVal = ""
        Try
            Dim lFoundNode As System.Xml.XmlNode = zo_Document.SelectSingleNode(cNodPath)
            ' The edit is made on a deep clone and swapped in afterwards. Setting InnerText
            ' replaces all of the clone's children with one text node.
            newNode = lFoundNode.Clone
            newNode.InnerText = cNodeVal

            Dim cParNode As String = namStrings.GetLastFgfLeft(cNodPath, "/")
            Dim lParNode As System.Xml.XmlNode = zo_Document.SelectSingleNode(cParNode)
            lParNode.ReplaceChild(newNode, lFoundNode)

            If lSourFile Then ChangeNodeVal = UpdateXmlFile()
        Catch ex As Exception
            ChangeNodeVal = ex.Message
        End Try
        Return ChangeNodeVal

    End Function
    Public Function ChangeAttrVal(ByVal cNodPath As String, ByVal arrAttributes As System.Array, ByVal lSourFile As Boolean) As String

        ChangeAttrVal = ""
        Try
            Dim cAttributeName As String
            Dim cAttributeValue As String
            Dim lFoundNode As System.Xml.XmlNode
            lFoundNode = zo_Document.SelectSingleNode(cNodPath)
            ' Attributes are changed on the clone. If a named attribute is missing,
            ' Attributes(name) is Nothing and the assignment throws before ReplaceChild, so the
            ' document is left unchanged.
            Dim newNode As System.Xml.XmlNode = lFoundNode.Clone
            ' arrAttributes is two-dimensional: column 0 holds the attribute name and column 1 the
            ' value, which is trimmed.
            For I As Integer = 0 To arrAttributes.GetLength(0) - 1
                cAttributeName = arrAttributes(I, 0)
                cAttributeValue = arrAttributes(I, 1).ToString.Trim
                newNode.Attributes(cAttributeName).Value = cAttributeValue
            Next
            Dim cParNode As String = namStrings.GetLastFgfLeft(cNodPath, "/")
            Dim lParNode As System.Xml.XmlNode = zo_Document.SelectSingleNode(cParNode)
            lParNode.ReplaceChild(newNode, lFoundNode)
            If lSourFile Then ChangeAttrVal = UpdateXmlFile()

        Catch ex As Exception
            ChangeAttrVal = ex.Message
        End Try
        Return ChangeAttrVal

    End Function

    Public Function AddNewNode(ByVal cNodPath As String, ByVal cNodeVal As String, ByVal lSourFile As Boolean) As String
        Dim cChildNode As String
        AddNewNode = ""
        Try
            Dim cParNode As String = namStrings.GetLastFgfLeft(cNodPath, "/")
            Dim lParNode As System.Xml.XmlNode = zo_Document.SelectSingleNode(cParNode)
            cChildNode = namStrings.GetLastFgfRight(cNodPath, "/")
            ' The element name is the part of cNodPath from GetLastFgfRight. The element is
            ' appended after any existing siblings, so repeated calls add duplicates rather than
            ' replacing.
            Dim lChilNode As System.Xml.XmlElement = zo_Document.CreateElement(cChildNode)

            lChilNode.InnerText = cNodeVal

            lParNode.AppendChild(lChilNode)


            If lSourFile Then AddNewNode = UpdateXmlFile()
        Catch ex As Exception
            AddNewNode = ex.Message
        End Try
        Return AddNewNode
    End Function

    Public Function AddNewNode(ByVal cNodPath As String, ByVal arrAttributes As System.Array, ByVal lSourFile As Boolean) As String
        Dim cChildNode As String, cAttributeName As String, cAttributeValue As String
        Dim attr As System.Xml.XmlNode
        AddNewNode = ""
        Try
            Dim cParNode As String = namStrings.GetLastFgfLeft(cNodPath, "/")
            Dim lParNode As System.Xml.XmlNode = zo_Document.SelectSingleNode(cParNode)
            cChildNode = namStrings.GetLastFgfRight(cNodPath, "/")
            Dim lChilNode As System.Xml.XmlElement = zo_Document.CreateElement(cChildNode)
            For I As Integer = 0 To arrAttributes.GetLength(0) - 1
                cAttributeName = arrAttributes(I, 0)
                cAttributeValue = arrAttributes(I, 1).ToString.Trim
                attr = zo_Document.CreateNode(Xml.XmlNodeType.Attribute, cAttributeName, "")
                attr.Value = cAttributeValue
                ' All attributes are built before the append, so a failure part-way leaves the
                ' document unchanged.
                lChilNode.Attributes.Append(attr)
            Next
            lParNode.AppendChild(lChilNode)

            If lSourFile Then AddNewNode = UpdateXmlFile()
        Catch ex As Exception
            AddNewNode = ex.Message
        End Try
        Return AddNewNode
    End Function
    Public Function UpdateXmlFile() As String
        UpdateXmlFile = ""
        Try
            ' After a failed load, both the document and the file name are Nothing, so this throws
            ' and the message is returned.
            zo_Document.Save(zc_XmlFile)
        Catch ex As Exception
            UpdateXmlFile = ex.Message
        End Try
        Return UpdateXmlFile
    End Function
End Class
