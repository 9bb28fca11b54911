' Base web control for table controls that turns redirect URL templates into concrete URLs and
' keeps per-control string values in the ASP.NET session. Placeholders written as {expression} are
' filled with values evaluated against a record. A placeholder whose prefix before ':' is a
' control ID is handled only by the control with that ID. Session keys combine the session ID, the
' page's app-relative path and a name, so one stored name stays separate per page. Saving to
' session runs at Unload only when the page asks for it; clearing runs at every PreRender; both go
' through overridable hooks that are empty here.
Imports System.Web.UI
Imports Utils = BaseClasses.Utils

Namespace UI

#Region "Section 2: Do not modify this section. (If modification is needed use the customizable section below.)"

    Public Class BaseApplicationTableControl
        Inherits System.Web.UI.Control

        ''' <summary>
        ''' Always throws here, so callers get an exception unless a derived class overrides this
        ''' overload.
        ''' </summary>
        Public Overridable Function ModifyRedirectUrl(ByVal redirectUrl As String, _
            ByVal redirectArgument As String, ByVal bEncrypt As Boolean) As String
            Throw New System.Exception("This function should be implemented by inherited table control class.")
        End Function

        Public Overridable Function ModifyRedirectUrl(ByVal redirectUrl As String, _
            ByVal redirectArgument As String, _
            ByVal rec As BaseClasses.IRecord, ByVal bEncrypt As Boolean) As String

            Dim result As String = Nothing
            ' Returns the URL unchanged when it is Nothing, blank, or has no '{', so no record is
            ' needed in that case.
            If redirectUrl Is Nothing OrElse redirectUrl.Trim() = String.Empty OrElse redirectUrl.IndexOf("{"c) < 0 Then
                result = redirectUrl
                Return result
            End If

            ' Replace the arguments in the source by the destination arguments
            If Len(redirectArgument) > 0 Then
                ' Positional arguments rename numbered placeholders: with redirectArgument
                ' "ID,Name", "{0}" becomes "{ID}" and "{1}" becomes "{Name}" before the scan
                ' below.
                Dim arguments() As String = Split(redirectArgument, ",")
                Dim iArg As Integer
                For iArg = 0 To arguments.Length - 1
                    redirectUrl = redirectUrl.Replace("{" & iArg.ToString() & "}", "{" & arguments(iArg) & "}")
                Next
                redirectArgument = ""
            End If

            Dim urlParams As String = redirectUrl
            Dim startIndex As Integer
            Dim endIndex As Integer
            Dim paramExpression As String
            Dim expressionCopy As String

            ' The scan uses "> 0", so a '{' at the very start of the remaining text ends the loop;
            ' for "a.aspx?x={ID}" the first '{' is at index 9 and the loop runs.
            While (urlParams.IndexOf("{"c) > 0 And _
                   urlParams.IndexOf("}"c) > 0 And _
                   urlParams.IndexOf("{"c) < urlParams.IndexOf("}"c))
                ' Calculate the param name and its corresponding value
                startIndex = urlParams.IndexOf("{"c)
                endIndex = urlParams.IndexOf("}"c)
                ' For "{ID}" at startIndex 9 and endIndex 12, this takes the 2 characters "ID";
                ' expressionCopy keeps the raw text for the final Replace after prefixes are
                ' stripped.
                paramExpression = urlParams.Substring(startIndex + 1, (endIndex - startIndex - 1))
                expressionCopy = paramExpression
                ' Moves past the closing brace so the next pass finds the following placeholder.
                urlParams = urlParams.Substring(endIndex + 1)

                Dim bIgnoreParam As Boolean = False
                Dim bForceIgnoreParam As Boolean = False
                Dim paramPrefix As String = Nothing
                ' A prefix exists only when ':' appears after the first character; ":X" has none.
                If paramExpression.IndexOf(":") > 0 Then
                    paramPrefix = paramExpression.Substring(0, paramExpression.IndexOf(":"))
                End If

                ' A prefix that is not a known expression prefix is taken as a control ID.
                If (Not IsNothing(paramPrefix)) AndAlso (paramPrefix.Length > 0) AndAlso _
                    (Utils.StringUtils.InvariantLCase(paramPrefix) <> Utils.StringUtils.InvariantLCase("NoUrlEncode:")) AndAlso _
                    (Not BaseClasses.Data.BaseRecord.IsKnownExpressionPrefix(paramPrefix)) Then
                    Dim currentUniqueID As String = ID
                    ' A leading underscore is dropped from this control's ID before comparing.
                    If (currentUniqueID.StartsWith("_")) Then
                        currentUniqueID = currentUniqueID.Remove(0, 1)
                    End If
                    ' A placeholder aimed at this control loses its prefix and is forced to
                    ' resolve; one aimed at another control stays in the URL untouched.
                    If (paramPrefix = currentUniqueID) Then
                        bForceIgnoreParam = True
                        paramExpression = paramExpression.Substring(paramExpression.IndexOf(":") + 1)
                    Else
                        bIgnoreParam = True
                    End If
                End If

                If (Not bIgnoreParam) Then
                    Dim htmlEncodeUrl As Boolean = True

                    ' "NoUrlEncode:" is matched case-insensitively and stripped, and the value is
                    ' then inserted without URL encoding.
                    If Utils.StringUtils.InvariantLCase(paramExpression).StartsWith(Utils.StringUtils.InvariantLCase("NoUrlEncode:")) Then
                        htmlEncodeUrl = False
                        paramExpression = paramExpression.Substring("NoUrlEncode:".Length)
                    End If

                    Dim paramValue As Object = Nothing
                    ' Evaluation errors are swallowed, so the value stays Nothing and is handled
                    ' below.
                    Try
                        If Not IsNothing(rec) Then
                            paramValue = rec.EvaluateExpression(paramExpression)
                        End If
                    Catch ex As System.Exception
                    End Try
                    If Not IsNothing(paramValue) Then
                        paramValue = paramValue.ToString
                    End If

                    ' A missing value for a placeholder aimed at this control becomes empty;
                    ' otherwise the method returns at once, keeping earlier substitutions and
                    ' leaving this and later placeholders in place.
                    If IsNothing(paramValue) Then
                        If bForceIgnoreParam Then
                            paramValue = String.Empty
                        Else
                            result = redirectUrl
                            Return result
                        End If
                    End If

                    ' Encode the url component so that it can be transmitted over the web
                    If htmlEncodeUrl Then
                        ' URL encoding runs before encryption, so encryption works on the encoded
                        ' text.
                        paramValue = System.Web.HttpUtility.UrlEncode(CType(paramValue, String))
                        If IsNothing(paramValue) Then
                            paramValue = String.Empty
                        End If
                    End If

                    If bEncrypt AndAlso (Not IsNothing(paramValue)) Then
                        ' Encryption needs the page to be a BaseApplicationPage; any other page
                        ' type makes the cast throw.
                        paramValue = CType(Page, BaseApplicationPage).Encrypt(CType(paramValue, String))
                    End If

                    ' Replace fills every occurrence of this exact placeholder text, not only the
                    ' one found.
                    redirectUrl = redirectUrl.Replace("{" & expressionCopy & "}", CType(paramValue, String))
                End If

            End While

            result = redirectUrl
            Return result

        End Function 'ModifyRedirectUrl

        ''' <summary>
        ''' Returns False when a placeholder prefixed with another control's ID is seen before any
        ''' prefixed with this ID; "{Other:X}" gives False, "{MyId:X}" or "{X}" gives True. The ID
        ''' is compared as is, without dropping an underscore.
        ''' </summary>
        Public Function AreAnyUrlParametersForMe(ByVal url As String, ByVal arg As String) As Boolean

            ' Replace the arguments in the source by the destination arguments
            If Len(arg) > 0 Then
                Dim arguments() As String = Split(arg, ",")
                Dim iArg As Integer
                For iArg = 0 To arguments.Length - 1
                    url = url.Replace("{" & iArg.ToString() & "}", "{" & arguments(iArg) & "}")
                Next
                arg = ""
            End If

            ' Check if any of the url parameters is used by this table.
            ' If no parameters for this table skip this url.
            Dim urlParams As String = url
            Dim bAnyUrlParamForMe As Boolean = False
            Dim startIndex As Integer
            Dim endIndex As Integer
            Dim paramExpression As String
            Dim expressionCopy As String
            While urlParams.IndexOf("{"c) > 0 And urlParams.IndexOf("}"c) > 0 And _
                urlParams.IndexOf("{"c) < urlParams.IndexOf("}"c)
                ' Calculate the param name and its corresponding value
                startIndex = urlParams.IndexOf("{"c)

                endIndex = urlParams.IndexOf("}"c)
                paramExpression = urlParams.Substring(startIndex + 1, (endIndex - startIndex - 1))
                expressionCopy = paramExpression
                urlParams = urlParams.Substring(endIndex + 1)

                Dim isParamForMe As Boolean = False

                Dim paramPrefix As String = Nothing
                If paramExpression.IndexOf(":") > 0 Then
                    paramPrefix = paramExpression.Substring(0, paramExpression.IndexOf(":"))
                End If
                If (Not IsNothing(paramPrefix)) AndAlso (paramPrefix.Length > 0) AndAlso _
                    (Utils.StringUtils.InvariantLCase(paramPrefix) <> Utils.StringUtils.InvariantLCase("NoUrlEncode:")) AndAlso _
                    (Not BaseClasses.Data.BaseRecord.IsKnownExpressionPrefix(paramPrefix)) Then
                    If (paramPrefix = Me.ID) Then
                        bAnyUrlParamForMe = False
                        ' A placeholder for this control settles the answer as True and stops the
                        ' scan.
                        Exit While
                    Else
                        bAnyUrlParamForMe = True
                    End If
                End If
            End While

            If bAnyUrlParamForMe = True Then
                AreAnyUrlParametersForMe = False
                Exit Function
            End If

            AreAnyUrlParametersForMe = True

        End Function

        ''' <summary>
        ''' Saving happens only when the page has set ShouldSaveControlsToSession, as it does before
        ''' redirecting away.
        ''' </summary>
        Protected Sub Control_SaveControls_Unload(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Unload

            Dim currentPage As BaseApplicationPage = CType(Me.Page, BaseApplicationPage)
            ' The cast requires the hosting page to be a BaseApplicationPage.
            If (currentPage.ShouldSaveControlsToSession = True) Then
                Me.SaveControlsToSession()
            End If
        End Sub

        ''' <summary>
        ''' Empty hook; derived controls supply what to save.
        ''' </summary>
        Protected Overridable Overloads Sub SaveControlsToSession()
        End Sub

        ''' <summary>
        ''' Runs on every request, after the Load stage, so values saved on an earlier request are
        ''' available until then and are removed here.
        ''' </summary>
        Protected Sub Control_ClearControls_PreRender(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.PreRender

            Me.ClearControlsFromSession()
        End Sub

        Protected Overridable Overloads Sub ClearControlsFromSession()
        End Sub


        Public Sub SaveToSession(ByVal control As Control, ByVal value As String)
            Me.SaveToSession(control.UniqueID, value)
        End Sub


        Public Function GetFromSession(ByVal control As Control, ByVal defaultValue As String) As String
            Return Me.GetFromSession(control.UniqueID, defaultValue)
        End Function


        Public Function GetFromSession(ByVal control As Control) As String
            Return Me.GetFromSession(control.UniqueID, Nothing)
        End Function


        Public Sub RemoveFromSession(ByVal control As Control)
            Me.RemoveFromSession(control.UniqueID)
        End Sub


        Public Function InSession(ByVal control As Control) As Boolean
            Return InSession(control.UniqueID)
        End Function


        ''' <summary>
        ''' The variable name is appended to the UniqueID with no separator.
        ''' </summary>
        Public Sub SaveToSession(ByVal control As Control, ByVal variable As String, ByVal value As String)
            Me.SaveToSession(control.UniqueID & variable, value)
        End Sub


        Public Function GetFromSession(ByVal control As Control, ByVal variable As String, ByVal defaultValue As String) As String
            Return Me.GetFromSession(control.UniqueID & variable, defaultValue)
        End Function


        Public Sub RemoveFromSession(ByVal control As Control, ByVal variable As String)
            Me.RemoveFromSession(control.UniqueID & variable)
        End Sub


        Public Function InSession(ByVal control As Control, ByVal variable As String) As Boolean
            Return InSession(control.UniqueID & variable)
        End Function


        Public Sub SaveToSession(ByVal name As String, ByVal value As String)
            ' Overwrites any earlier value under the same key.
            Page.Session.Item(GetValueKey(name)) = value
        End Sub


        Public Function GetFromSession(ByVal name As String, ByVal defaultValue As String) As String
            Dim value As String = CType(Page.Session.Item(GetValueKey(name)), String)
            ' Whitespace-only values count as missing and yield the default.
            If value Is Nothing OrElse value.Trim = "" Then
                value = defaultValue
            End If
            Return value
        End Function


        Public Function GetFromSession(ByVal name As String) As String
            Return Me.GetFromSession(name, Nothing)
        End Function


        Public Sub RemoveFromSession(ByVal name As String)
            Page.Session.Remove(GetValueKey(name))
        End Sub


        Public Function InSession(ByVal name As String) As Boolean
            ' A whitespace-only value counts as present here, while GetFromSession treats it as
            ' missing.
            Return (Page.Session.Item(GetValueKey(name)) IsNot Nothing)
        End Function


        Public Function GetValueKey(ByVal name As String) As String
            ' Keys join the session ID, page path and name with no separator, so the same control
            ' name on two pages gives two keys, e.g. path "~/a.aspx" plus name "grid" gives
            ' "…~/a.aspxgrid".
            Return Page.Session.SessionID & Page.AppRelativeVirtualPath & name
        End Function


    End Class


#End Region


End Namespace
