Imports System.Xml.Linq

Namespace pRoMiSeLanguage

    Public Class Language_Data
        Public Lang As String
    End Class

    Public Class pRoMiSeLanguage

        ' The texts of one page, section and language of the language file, in text-ID order (textID -1: all of them).
        Public Shared Function ListLangInfo(ByVal pageID As Integer, ByVal sectionID As Integer, ByVal textID As Integer, ByVal langID As Integer, ByVal langFilePath As String) As List(Of Language_Data)
            Return (From t In XDocument.Load(langFilePath)...<Text>
                    Where t.Parent.Parent.@ID = pageID AndAlso t.Parent.@ID = sectionID AndAlso t.@LangID = langID AndAlso (textID = -1 OrElse t.@ID = textID)
                    Order By CInt(t.@ID)
                    Select New Language_Data With {.Lang = t.Value}).ToList()
        End Function

    End Class

End Namespace
