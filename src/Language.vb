Namespace pRoMiSeLanguage

    Public Class Language_Data
        Public Lang As String
    End Class

    Public Class pRoMiSeLanguage

        ' The texts of a form's section in a language, in the order of the file; itemID -1 takes every item.
        Public Shared Function ListLangInfo(ByVal formID As Integer, ByVal section As Integer, ByVal itemID As Integer, ByVal langID As Integer, ByVal fileName As String) As List(Of Language_Data)
            Dim objData As New List(Of Language_Data)
            Dim doc As XDocument
            ' The stream is closed as soon as the document is parsed, so the file is not held open
            ' while items are matched.
            Using stream As System.IO.Stream = System.IO.File.OpenRead(fileName)
                doc = XDocument.Load(stream)
            End Using
            ' Each Item element directly under the root is tested. The file is read again on every
            ' call, because nothing is cached, and matches keep the file's order.
            For Each item As XElement In doc.Root.Elements("Item")
                If item.@FormID = formID And item.@Section = section And item.@LangID = langID And (itemID = -1 Or item.@ItemID = itemID) Then
                    objData.Add(New Language_Data With {.Lang = item.Value})
                End If
            Next
            Return objData
        End Function

    End Class

End Namespace
