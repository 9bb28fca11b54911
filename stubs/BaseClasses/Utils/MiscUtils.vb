' Stand-in for the generator's runtime library BaseClasses, written from its callers (CMSPro).
' Helpers of the generated controls: control lookup, alerts, drop-down lists, field look-ups.

Namespace BaseClasses.Utils

    Public Class MiscUtils

        ''' <summary>The value generated drop-down lists give their "please select" item.</summary>
        Friend Const PleaseSelect As String = "--PLEASE_SELECT--"

        ''' <summary>Depth-first search below parent for a control with this ID (exact case first,
        ''' then ignoring case); Nothing if none.</summary>
        Public Shared Function FindControlRecursively(ByVal parent As Control, ByVal id As String) As Control
            If parent Is Nothing OrElse id Is Nothing Then Return Nothing
            Dim found As Control = Find(parent, id, StringComparison.Ordinal)
            If found Is Nothing Then found = Find(parent, id, StringComparison.OrdinalIgnoreCase)
            Return found
        End Function

        Private Shared Function Find(ByVal parent As Control, ByVal id As String, ByVal comparison As StringComparison) As Control
            ' Only children that exist are searched: reading Controls of a Repeater makes its items,
            ' and before its view state is loaded (Init of a postback) it would make none for good.
            If Not parent.HasControls() Then Return Nothing
            For Each child As Control In parent.Controls
                If String.Equals(child.ID, id, comparison) Then Return child
                Dim found As Control = Find(child, id, comparison)
                If found IsNot Nothing Then Return found
            Next
            Return Nothing
        End Function

        ''' <summary>The nearest ancestor of child with this ID; Nothing if none.</summary>
        Public Shared Function GetParentControlObject(ByVal child As Control, ByVal id As String) As Control
            If child Is Nothing Then Return Nothing
            Dim p As Control = child.Parent
            While p IsNot Nothing
                If String.Equals(p.ID, id, StringComparison.OrdinalIgnoreCase) Then Return p
                p = p.Parent
            End While
            Return Nothing
        End Function

        ''' <summary>Shows message in a JavaScript alert when the page reaches the browser.</summary>
        Public Shared Sub RegisterJScriptAlert(ByVal control As Control, ByVal key As String, ByVal message As String)
            Dim page As Page = Nothing
            If control IsNot Nothing Then page = control.Page
            If page Is Nothing Then page = TryCast(control, Page)
            If page Is Nothing AndAlso HttpContext.Current IsNot Nothing Then page = TryCast(HttpContext.Current.Handler, Page)
            If page Is Nothing Then Return
            Dim script As String = "alert(" & JsString(message) & ");"
            Dim sm As ScriptManager = ScriptManager.GetCurrent(page)
            If sm IsNot Nothing AndAlso sm.IsInAsyncPostBack Then
                ScriptManager.RegisterStartupScript(page, page.GetType(), key, script, True)
            Else
                page.ClientScript.RegisterStartupScript(page.GetType(), key, script, True)
            End If
        End Sub

        Private Shared Function JsString(ByVal s As String) As String
            Dim sb As New System.Text.StringBuilder("""")
            For Each ch As Char In If(s, "")
                Select Case ch
                    Case """"c : sb.Append("\""")
                    Case "\"c : sb.Append("\\")
                    Case ControlChars.Cr : sb.Append("\r")
                    Case ControlChars.Lf : sb.Append("\n")
                    Case ControlChars.Tab : sb.Append("\t")
                    Case "<"c : sb.Append("\x3C")
                    Case ">"c : sb.Append("\x3E")
                    Case "'"c : sb.Append("\'")
                    Case Else : sb.Append(ch)
                End Select
            Next
            Return sb.Append("""").ToString()
        End Function

        ''' <summary>The value chosen in the list in this request ("" for the "please select" item).</summary>
        Public Shared Function GetValueSelectedPageRequest(ByVal list As ListControl) As String
            Dim value As String = Nothing
            Dim page As Page = list.Page
            If page IsNot Nothing AndAlso page.IsPostBack Then value = page.Request.Form(list.UniqueID)
            If value Is Nothing Then value = list.SelectedValue
            If value = PleaseSelect Then Return ""
            Return value
        End Function

        ''' <summary>Selects the item with this value; False (nothing changed) if there is none.</summary>
        Public Shared Function SetSelectedValue(ByVal list As ListControl, ByVal value As String) As Boolean
            Dim item As ListItem = list.Items.FindByValue(value)
            If item Is Nothing Then Return False
            list.ClearSelection()
            item.Selected = True
            Return True
        End Function

        Public Shared Function IsValueSelected(ByVal value As String) As Boolean
            Return value IsNot Nothing AndAlso value.Trim() <> "" AndAlso value <> PleaseSelect
        End Function

        Public Shared Function IsValueSelected(ByVal box As TextBox) As Boolean
            Return box IsNot Nothing AndAlso IsValueSelected(box.Text)
        End Function

        Public Shared Function IsValueSelected(ByVal list As ListControl) As Boolean
            Return list IsNot Nothing AndAlso IsValueSelected(list.SelectedValue)
        End Function

        ''' <summary>The text of the box, or defaultValue when it is empty.</summary>
        Public Shared Function GetSelectedValue(ByVal box As TextBox, ByVal defaultValue As String) As String
            If box IsNot Nothing AndAlso box.Text IsNot Nothing AndAlso box.Text.Trim() <> "" Then Return box.Text
            Return defaultValue
        End Function

        ''' <summary>The full formatted value of column columnName of the record recordId (XML key or
        ''' KeyValue.ToString text) of the table tableName ("Namespace.Type, App_Code").</summary>
        Public Shared Function GetFieldData(ByVal tableName As String, ByVal recordId As String, ByVal columnName As String) As String
            Dim table As BaseTable = BaseTable.CreateInstance(tableName)
            If table Is Nothing Then Throw New ArgumentException("Unknown table " & tableName)
            Dim col As BaseColumn = table.TableDefinition.GetByName(columnName)
            If col Is Nothing Then Throw New ArgumentException("Unknown column " & columnName)
            Dim rec As BaseRecord = CType(table.GetRecordData(recordId, False), BaseRecord)
            If rec Is Nothing Then Return ""
            Return rec.Format(col)
        End Function
    End Class

End Namespace
