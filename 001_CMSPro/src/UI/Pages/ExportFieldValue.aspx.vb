Imports BaseClasses.Utils

Namespace UI.Pages

''' <summary>
''' Shared/ExportFieldValue.aspx?Table=TableClassName&amp;Field=Column&amp;Record=Key (as
''' GenerateCode's GetImage builds it, e.g. Table "CMSPro.Business.ContentTable, App_Code"): writes
''' the field of the record to the response, image bytes with their image content type, other
''' values as text. An unknown table, field or record gives 404.
''' </summary>
Partial Public Class ExportFieldValue
    Inherits BaseApplicationPage

    Protected Overridable Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.Authorize(Me.GetAuthorizedRoles())
        Dim table As BaseTable = BaseTable.CreateInstance(Me.Request.QueryString("Table"))
        Dim column As BaseColumn = Nothing
        Dim record As BaseRecord = Nothing
        If table IsNot Nothing Then column = table.TableDefinition.ColumnList.GetByUniqueName(Me.Request.QueryString("Field"))
        If column IsNot Nothing Then
            Try
                DbUtils.StartTransaction()
                record = CType(table.GetRecordData(Me.Request.QueryString("Record"), False), BaseRecord)
            Catch ex As Exception When Not TypeOf ex Is System.Data.Common.DbException
                ' no such record, or no key of the table
            Finally
                DbUtils.EndTransaction()
            End Try
        End If
        Me.Response.Clear()
        Me.Response.Cache.SetCacheability(HttpCacheability.NoCache)
        Dim bytes As Byte() = Nothing
        If record IsNot Nothing AndAlso TypeOf column Is ImageColumn Then bytes = record.GetValue(column).ToBinary()
        If record Is Nothing OrElse (TypeOf column Is ImageColumn AndAlso bytes Is Nothing) Then
            Me.Response.StatusCode = 404
            Me.Response.ContentType = "text/plain"
            Me.Response.Write("Not found")
        ElseIf bytes IsNot Nothing Then
            Me.Response.ContentType = ImageContentType(bytes)
            Me.Response.BinaryWrite(bytes)
        Else
            Me.Response.ContentType = "text/plain"
            Me.Response.Charset = "utf-8"
            Me.Response.Write(record.Format(column))
        End If
        Me.Response.End()
    End Sub

    ' The image type the bytes start with.
    Private Shared Function ImageContentType(ByVal bytes As Byte()) As String
        Dim head As String = System.Text.Encoding.ASCII.GetString(bytes, 0, Math.Min(bytes.Length, 4))
        If head.StartsWith("GIF8") Then Return "image/gif"
        If bytes.Length >= 4 AndAlso bytes(0) = &H89 AndAlso head.Substring(1) = "PNG" Then Return "image/png"
        If bytes.Length >= 2 AndAlso bytes(0) = &HFF AndAlso bytes(1) = &HD8 Then Return "image/jpeg"
        If head.StartsWith("BM") Then Return "image/bmp"
        Return "application/octet-stream"
    End Function

End Class

End Namespace
