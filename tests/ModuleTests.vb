''' <summary>
''' Checks Translate against a one-line data file: a known key returns its text, and an unknown key
''' returns unchanged and is listed once.
''' </summary>
<Collection("Screens")>
Public Class ModuleTests
    <Fact>
    Public Sub TranslateGivesTheTextOrTheKey()
        Fresh()
        Dim Shipped = DataFile("Data\InvenTranslate.txt")
        Try
            File.WriteAllText(Shipped, "#done~Klaar@E" & vbCrLf, New Text.UTF8Encoding(True))
            Assert.Equal("Klaar", Translate("Done", LanguageMark))
            Assert.Equal("No such key", Translate("No such key", LanguageMark))
            Translate("No such key", LanguageMark)
            Assert.Single(File.ReadAllLines(DataFile("Temp\Newletter.txt")), "#no such key~")
        Finally
            ' This runs even when an assertion fails, and it leaves the file holding only a UTF-8
            ' byte order mark.
            File.WriteAllBytes(Shipped, New Byte() {&HEF, &HBB, &HBF})
        End Try
    End Sub
End Class
