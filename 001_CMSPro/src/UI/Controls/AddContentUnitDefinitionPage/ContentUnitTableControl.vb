' Manages the editable grid of content unit lines on the add page. The add button sets a count of
' blank lines to add. AddNewRecords turns the visible unsaved rows plus that many blank ones into
' records and places them ahead of the existing DataSource. PreRender then numbers the last line
' and, for unit type "2", locks the first line. The unit type is read from a dropdown found on the
' page by the ID ContentUnitType.
Imports BaseClasses.Utils

Namespace UI.Controls.AddContentUnitDefinitionPage

Public Class ContentUnitTableControl
	Inherits BaseContentUnitTableControl

	''' <summary>
	''' Sets AddNewRecord to 2 before the base handler runs; AddNewRecords adds that many blank
	''' records and then clears the count.
	''' </summary>
	Public Overrides Sub ContentUnitAddButton_Click(ByVal sender As Object, ByVal args As System.Web.UI.ImageClickEventArgs)
        AddNewRecord = 2
        MyBase.ContentUnitAddButton_Click(sender, args)
    End Sub

    Private Sub TableControl_PreRender(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.PreRender
        Dim ctRows() As ContentUnitTableControlRow = GetRecordControls()

        Dim contentType As String = CType(Page.FindControl("ContentUnitType"), System.Web.UI.WebControls.DropDownList).Text
        ' For unit type 2, the first line is held fixed. A lone row is forced to content type 1
        ' with order 1. With more rows, row 0 is held the same way.
        If contentType = "2" Then
            If Not IsNothing(ctRows) AndAlso ctRows.Length = 1 Then
                Dim myRow As ContentUnitTableControlRow = ctRows(ctRows.Length - 1)

                myRow.ContentType1.SelectedValue = "1"
                myRow.ContentType1.Enabled = False
                myRow.LineOrder.Text = "1"
                myRow.LineOrder.Enabled = False
            ElseIf ctRows.Length > 1 Then
                Dim myRow As ContentUnitTableControlRow = ctRows(ctRows.Length - 1)
                ' Only the last row is renumbered: with three rows it gets "3", and earlier rows
                ' keep whatever order they already hold.
                myRow.LineOrder.Text = CStr(ctRows.Length)

                myRow = ctRows(0)
                myRow.ContentType1.SelectedValue = "1"
                myRow.ContentType1.Enabled = False
                myRow.LineOrder.Text = "1"
                myRow.LineOrder.Enabled = False
            End If
        Else
            If Not IsNothing(ctRows) AndAlso ctRows.Length = 1 Then
                Dim myRow As ContentUnitTableControlRow = ctRows(ctRows.Length - 1)
                myRow.LineOrder.Text = "1"
            ElseIf ctRows.Length > 1 Then
                Dim myRow As ContentUnitTableControlRow = ctRows(ctRows.Length - 1)
                myRow.LineOrder.Text = CStr(ctRows.Length)
            End If
        End If


    End Sub

	Protected Overrides Sub AddNewRecords()

        ' Rebuilt rows go first in repeater order and blank records follow, and the whole list is
        ' then placed ahead of the existing data.
        Dim newRecordList As New System.Collections.ArrayList()

        ' Collect the values of the visible new record controls.

        If Not Me.ResetData Then
            Dim rc As System.Web.UI.WebControls.Repeater = CType(Me.FindControl("ContentUnitTableControlRepeater"), System.Web.UI.WebControls.Repeater)
            For Each repItem As System.Web.UI.WebControls.RepeaterItem In rc.Items
                Dim recControl As ContentUnitTableControlRow = CType(repItem.FindControl("ContentUnitTableControlRow"), ContentUnitTableControlRow)
                If Not recControl.Visible Then
                    Continue For
                End If


                ' Rows bound to stored records are skipped, so only unsaved rows are rebuilt from
                ' their inputs.
                If (recControl.IsNewRecord) Then
                    Dim rec As Business.ContentUnitRecord = New Business.ContentUnitRecord()

                    If MiscUtils.IsValueSelected(recControl.ContentType1) Then
                        ' The ContentType1 dropdown feeds the ContentType0 column. Empty inputs
                        ' here and below are skipped, which leaves that field unset on the record.
                        rec.Parse(recControl.ContentType1.SelectedItem.Value, Business.ContentUnitTable.ContentType0)
                    End If

                    If recControl.LineOrder.Text <> "" Then
                        rec.Parse(recControl.LineOrder.Text, Business.ContentUnitTable.LineOrder)
                    End If
                    If recControl.UnitLabel.Text <> "" Then
                        rec.Parse(recControl.UnitLabel.Text, Business.ContentUnitTable.UnitLabel)
                    End If


                    newRecordList.Add(rec)
                End If
            Next
        End If

        ' Add any new record to the list.
        Dim index As Integer = 0
        For index = 1 To Me.AddNewRecord
            newRecordList.Add(New Business.ContentUnitRecord())

        Next
        ' Reset so a later call does not add the blank rows again.
        Me.AddNewRecord = 0

        ' Finally, add any new records to the DataSource.
        If newRecordList.Count > 0 Then
            Dim finalList As ArrayList = New ArrayList(Me.DataSource)
            ' InsertRange at index 0 puts the new rows first. For example, two blanks and three
            ' existing records give five entries, with the blanks at positions 0 and 1.
            finalList.InsertRange(0, newRecordList)

            ' ToArray with the record type yields a typed array, which the DirectCast back to
            ' ContentUnitRecord() requires.
            Me.DataSource = DirectCast(finalList.ToArray(GetType(Business.ContentUnitRecord)), Business.ContentUnitRecord())
        End If

    End Sub
		
End Class
	
End Namespace
