' Base for readers that return a file's rows as string arrays; GetParser picks the concrete reader
' by file type.
Option Strict On

Imports Microsoft.VisualBasic

Namespace UI

Public MustInherit Class Parser
    Public Enum FileTypes
        CSV = 0
    End Enum

    ''' <summary>
    ''' Only CSV maps to a reader; any other value returns Nothing.
    ''' </summary>
    Public Shared Function GetParser(ByVal filePath As String, ByVal type As FileTypes) As Parser
        Dim parse As Parser = Nothing

        Select Case type
            Case FileTypes.CSV
                parse = New CsvParser(filePath)
        End Select

        Return parse
    End Function

    Public MustOverride Sub Reset()

    Public MustOverride Function GetNextRow() As String()

    Public MustOverride Sub Close()
End Class

End Namespace
