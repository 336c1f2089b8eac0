Imports dllCommon_cj

' Writes a small XML file, reads and changes a node with claXmlOper, and encrypts and decrypts
' its value with claDESCrypt.
Module Program
    Sub Main()
        Dim cFile As String = IO.Path.Combine(IO.Path.GetTempPath(), "dllCommoncj_example.xml")
        namStrings.StrToFile("<config><user>alice</user></config>", cFile, False)

        Dim oXml As New claXmlOper(cFile)
        Console.WriteLine("user: " & oXml.GetNodeVal("/config/user"))
        oXml.ChangeNodeVal("/config/user", "bob", True)
        Console.WriteLine("user after change: " & New claXmlOper(cFile).GetNodeVal("/config/user"))

        Dim oCrypt As New claDESCrypt("secret key")
        Dim cCipher As String = oCrypt.EncryptData("bob")
        Console.WriteLine("encrypted: " & cCipher)
        Console.WriteLine("decrypted: " & oCrypt.DecryptData(cCipher))
    End Sub
End Module
