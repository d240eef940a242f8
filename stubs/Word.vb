' Stand-in for Microsoft Word's interop classes, which Module1.GenePS drives. Word does not run
' here: this lets GenePS build and run, and PrintOut writes the open document's file as it is.
Imports System.IO

Namespace Microsoft.Office.Interop.Word

    Public Enum WdPrintOutRange
        wdPrintAllDocument = 0
    End Enum

    Public Class Application
        Public Property Visible As Boolean
        Public ReadOnly Property WordBasic As New WordBasic

        Public Sub PrintOut(Optional ByVal Background As Object = Nothing, Optional ByVal Append As Object = Nothing,
                            Optional ByVal Range As Object = Nothing, Optional ByVal OutputFileName As Object = Nothing)
            If WordBasic.Document IsNot Nothing Then File.Copy(WordBasic.Document, CStr(OutputFileName), True)
        End Sub
    End Class

    Public Class WordBasic
        Friend Document As String

        Public Sub Fileopen(ByVal name As String)
            Document = name
        End Sub

        Public Sub close(ByVal name As String)
            Document = Nothing
        End Sub
    End Class

End Namespace
