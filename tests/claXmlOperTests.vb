Imports Xunit
Imports dllCommon_cj

Public Class claXmlOperTests
    ''' <summary>
    ''' Each call writes a fresh two-item document into its own new folder, so the tests never share
    ''' or overwrite a file.
    ''' </summary>
    Private Function NewXmlFile() As String
        Dim cFile As String = NewDir() & "\data.xml"
        IO.File.WriteAllText(cFile, "<root><item id=""1"">a</item><item id=""2"">b</item></root>")
        Return cFile
    End Function

    <Fact>
    Public Sub ReadsNodesAttributesAndChildren()
        Dim oXml As New claXmlOper(NewXmlFile())
        Assert.Equal("a", oXml.GetNodeVal("/root/item"))
        ' XPath positions count from 1, so item[2] is the second item, while an unindexed path
        ' such as the one above yields the first match.
        Assert.Equal("2", oXml.GetAttrVal("/root/item[2]", "id"))
        Assert.Equal({"a", "b"}, oXml.GetChilNodesVal("/root"))
        Assert.Equal({"1", "2"}, oXml.GetChilNodesAttr("/root", "id"))
        ' Given the loaded document's root element, the XmlNode overload reads the same attributes
        ' as the path overload.
        Assert.Equal({"1", "2"}, oXml.GetChilNodesAttr(oXml.zo_Document.DocumentElement, "id"))
        ' Child index 1 picks the second item, and the returned path carries no position, so both
        ' items give the same path.
        Assert.Equal("/root/item", oXml.GetNodPath("/root", 1))
        ' The comment is added only in memory, not saved; it then counts as a child of its own,
        ' and Nothing stands in its place because it has no such attribute.
        oXml.zo_Document.DocumentElement.PrependChild(oXml.zo_Document.CreateComment("c"))
        Assert.Equal({Nothing, "1", "2"}, oXml.GetChilNodesAttr("/root", "id"))
    End Sub

    <Fact>
    Public Sub EditsAreSavedToTheFile()
        Dim cFile As String = NewXmlFile()
        Dim oXml As New claXmlOper(cFile)
        ' Edits made with False change only the loaded document; the final call with True writes
        ' all five of them to the file at once.
        Assert.Equal("", oXml.AddNewNode("/root/note", "n", False))
        ' The attribute value " x " is read back as "x" once the file is reloaded.
        Assert.Equal("", oXml.AddNewNode("/root/tag", New String(,) {{"k", " x "}}, False))
        Assert.Equal("", oXml.ChangeNodeVal("/root/item[2]", "z", False))
        Assert.Equal("", oXml.ChangeAttrVal("/root/item[2]", New String(,) {{"id", "9"}}, False))
        Assert.Equal("", oXml.DeleNode("/root/item[1]", True))

        Dim oSaved As New claXmlOper(cFile)
        ' The first item is gone, and the new nodes follow the remaining item in the order they
        ' were added; the tag, which has only an attribute, reads as an empty value.
        Assert.Equal({"z", "n", ""}, oSaved.GetChilNodesVal("/root"))
        Assert.Equal("9", oSaved.GetAttrVal("/root/item", "id"))
        Assert.Equal("x", oSaved.GetAttrVal("/root/tag", "k"))
        Assert.Equal({Nothing, Nothing, "x"}, oSaved.GetChilNodesAttr("/root", "k"))
    End Sub

    <Fact>
    Public Sub MissingFileOrNodeGivesNothingOrTheMessage()
        ' Loading a missing file does not throw; reads then give Nothing and saving gives a
        ' message.
        Dim oNone As New claXmlOper(NewDir() & "\none.xml")
        Assert.Null(oNone.GetNodeVal("/root/item"))
        Assert.Null(oNone.GetChilNodesVal("/root"))
        Assert.Null(oNone.GetChilNodesAttr("/root", "id"))
        Assert.NotEqual("", oNone.UpdateXmlFile())

        Dim oXml As New claXmlOper(NewXmlFile())
        Assert.Null(oXml.GetAttrVal("/root/item", "none"))
        Assert.Null(oXml.GetNodPath("/root", 5))
        Assert.NotEqual("", oXml.ChangeNodeVal("/root/none", "z", False))
        ' ChangeAttrVal does not create an attribute the node lacks; it returns a message instead.
        Assert.NotEqual("", oXml.ChangeAttrVal("/root/item", New String(,) {{"none", "1"}}, False))
        Assert.NotEqual("", oXml.DeleNode("/root/none", False))
        Assert.NotEqual("", oXml.AddNewNode("/none/x", "v", False))

        ' A save that fails, here to a path that is now a folder, gives its message.
        Dim cFile As String = NewXmlFile()
        Dim oUnsaved As New claXmlOper(cFile)
        IO.File.Delete(cFile)
        IO.Directory.CreateDirectory(cFile)
        Assert.NotEqual("", oUnsaved.DeleNode("/root/item[1]", True))
        Assert.NotEqual("", oUnsaved.ChangeNodeVal("/root/item", "z", True))
        Assert.NotEqual("", oUnsaved.ChangeAttrVal("/root/item", New String(,) {{"id", "9"}}, True))
        Assert.NotEqual("", oUnsaved.AddNewNode("/root/note", "n", True))
        Assert.NotEqual("", oUnsaved.AddNewNode("/root/tag", New String(,) {{"k", "x"}}, True))
    End Sub
End Class
