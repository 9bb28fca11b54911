' Adjusts the add-content-unit-definition form to the chosen unit type. Before each render it sets
' the story page example text and shows or hides the order-by and story location inputs. The two
' dropdown overrides remove the placeholder entry after the base class fills each list, and
' Validate adds a unit-type check after the base validation. Both the display rule and the
' validation key off the selected value "2", the type that needs a story page location.
Imports System.Web.UI.WebControls

Namespace UI.Controls.AddContentUnitDefinitionPage

Public Class ContentUnitDefinitionRecordControl
	Inherits BaseContentUnitDefinitionRecordControl

    ''' <summary>
    ''' Runs on every render, so visibility follows the current selection after each postback. Any
    ''' value other than "1" or "2" leaves visibility as it was, though the example text is still
    ''' set.
    ''' </summary>
    Private Sub ConditionalDisplay_RecordControl_PreRender(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.PreRender
        CType(Me.Page.FindControl("storyPageExample"), Literal).Text = "<br />e.g. " & ControlChars.Quote & "news/articlepage.aspx" & ControlChars.Quote & " or " & ControlChars.Quote & "productpage.aspx" & ControlChars.Quote
        If ContentUnitType.SelectedValue = "1" Then
            CType(Me.Page.FindControl("storyPageExample"), Literal).Visible = False

            OrderBy.Visible = False
            OrderByLabel.Visible = False

            StoryPageLocation.Visible = False
            StoryPageLocationLabel.Visible = False

            IndexPageLocationLabel.Text = Page.GetResourceValue("Menu:IndexPage", "CMSPro")
        ElseIf ContentUnitType.SelectedValue = "2" Then
            CType(Me.Page.FindControl("storyPageExample"), Literal).Visible = True

            OrderBy.Visible = True
            OrderByLabel.Visible = True

            StoryPageLocation.Visible = True
            StoryPageLocationLabel.Visible = True

            IndexPageLocationLabel.Text = Page.GetResourceValue("Menu:IndexPage", "CMSPro")
        End If
        
    End Sub

    ''' <summary>
    ''' Removing the "** Please Select **" item after the base fill leaves only real unit types, so
    ''' the placeholder cannot be submitted as the type.
    ''' </summary>
    Protected Overrides Sub PopulateContentUnitTypeDropDownList(ByVal selectedValue As String, ByVal maxItems As Integer)
        MyBase.PopulateContentUnitTypeDropDownList(selectedValue, maxItems)
        
        Dim li As ListItem = Me.ContentUnitType.Items.FindByText("** Please Select **")
        If Not li Is Nothing Then
            Me.ContentUnitType.Items.Remove(li)
        End If
    End Sub

    Protected Overrides Sub PopulateOrderByDropDownList(ByVal selectedValue As String, ByVal maxItems As Integer)
        MyBase.PopulateOrderByDropDownList(selectedValue, maxItems)
        Dim li As ListItem = Me.OrderBy.Items.FindByText("** Please Select **")
        If Not li Is Nothing Then
            Me.OrderBy.Items.Remove(li)
        End If
    End Sub

    ''' <summary>
    ''' Runs after the base checks. Type "2" with an empty story location throws with the message
    ''' below, while type "1" with an empty location passes.
    ''' </summary>
    Public Overrides Sub Validate()
        MyBase.Validate()
        If ContentUnitType.SelectedValue = "2" And StoryPageLocation.Text = "" Then
            Dim exceptionMessage As String = "A location and filename for the story file must be specified."
            Throw New Exception(exceptionMessage)
        End If

    End Sub

End Class

End Namespace
