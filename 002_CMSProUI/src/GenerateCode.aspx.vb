Option Strict Off
#Region "Imports statements"

' You may need to customize these Imports statements.  However, to
' migrate ASP.NET Web Forms faster, be sure you have
' Option Strict set to Off.
Imports System.Data.SqlClient
Imports System.Configuration
Imports PG.SerialKeyMaker.Utility.API
Imports Microsoft.Win32

#End Region


#Region ""

Partial Public Class GenerateCode
    Inherits CMSPro.UI.BaseApplicationPage
    Implements System.Web.SessionState.IRequiresSessionState

#Region "Connectiton String Retrieval"
       ''' <summary>
       ''' Read once per page instance from the "ConnectionString" configuration entry; every query
       ''' in Page_Init opens a new connection with it. If the entry is missing, the lookup yields
       ''' Nothing and ToString throws while the page is being constructed.
       ''' </summary>
       Dim ConnectionString As String = System.Configuration.ConfigurationManager.ConnectionStrings("ConnectionString").ToString()
#End Region


#Region "Logging Stuff"
    ''' <summary>
    ''' Handed to classLicense in Page_Init together with the key constant below.
    ''' </summary>
    Private m_objLogObject As classLogging
    Const mc_strLogFileAndPath As String = "c:\logicalcms.log"
    ''' <summary>
    ''' Passed to the classLicense constructor; the license object uses it with the serial read from
    ''' the registry to decide whether the page may run.
    ''' </summary>
    Const mc_strMyPrivateKey As String = "YOUR_PRIVATE_KEY"
#End Region


    Private m_objLicense As classLicense


    ''' <summary>
    ''' Page_Load calls this only on the first, non-postback request, so custom logic added here
    ''' runs just before the base data binding.
    ''' </summary>
    Public Sub LoadData()

        ' You can also write your own logic in this sub

        Me.LoadData_Base()
    End Sub

#Region "Event Handler"
    ''' <summary>
    ''' Runs on Init, before Page_Load. It first checks the license, then reads the content unit
    ''' definition chosen by the "cud" query value and fills six text boxes with generated markup
    ''' and code-behind for the user to paste into their own pages. All output is built as strings;
    ''' nothing generated is executed here.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Init
        Dim objLicense As classLicense = New classLicense(mc_strMyPrivateKey, m_objLogObject)

        ' ValidateKey is called again for each property below, and each call rereads the serial
        ' through ReadSerialNumber. An invalid serial sends the request to the registration page,
        ' and Server.Transfer ends the current request, so none of the generation below runs.
        If objLicense.ValidateKey(ReadSerialNumber).IsCurrentlyValid = False Then
            Me.Server.Transfer("../security/register.aspx")
        Else
            If objLicense.ValidateKey(ReadSerialNumber).Expires Then
                ' DateDiff counts whole days from now to the valid-through date, so a date ten
                ' days ahead reads "expires in 10 Days".
                ltDemoMessage.Text = "This DEMO Version of Logical CMS expires in " & DateDiff(DateInterval.Day, Now, objLicense.ValidateKey(ReadSerialNumber).DateValidThrough) & " Days. <a href=""../security/register.aspx"">Register Now</a>"
            End If
        End If

        Dim cudid As Integer
        ' Val reads the leading number and gives 0 for non-numeric input, so "cud=12" yields 12
        ' and "cud=abc" yields 0.
        cudid = Val(Replace(Me.Request.QueryString("cud"), "'", "''"))
        Dim body As String = String.Empty
        Dim csbody As String = String.Empty
        Dim spacelesscontentunitdescription As String = String.Empty
        Dim ContentUnitType As Integer
        Dim curcontentunitid As String
        Dim cutype As Integer
        ' Stays True until the first content unit has been handled. It marks the unit that becomes
        ' the repeater's link text, and it tells the SQL builder whether a new string literal must
        ' be opened.
        Dim isholding As Boolean = True
        Dim dssource As String
        Dim contenttype As Integer
        Dim IndexLocation As String = String.Empty
        Dim StoryDetailLocation As String = String.Empty
        Dim reptname As String = String.Empty
        ' Every generated line ends with CRLF so that it shows as a separate line in the
        ' multi-line text boxes.
        Dim linebreaks As String = vbCrLf
        Dim updatefieldsection As String = String.Empty
        Dim updatefieldsectionC As String = String.Empty
        Dim updatefieldsectionCodeBehind As String = String.Empty
        Dim mainsqlsectioncodebehind As String = String.Empty
        Dim mainsqlsection As String = String.Empty
        Dim controldeclarations As String = String.Empty
        Dim getLCMStextC As String = String.Empty
        Dim mainsqlsectionC As String = String.Empty
        Dim getLCMStext As String =String.Empty
        Dim getLCMSimageC As String = String.Empty
        Dim getLCMSimage As String = String.Empty
        Dim fieldlabel As String=""
        Dim spacelessunitlabel As String = String.Empty
        Dim contentunits As String = String.Empty
        Dim sql As String


        ' Fetches the definition's name and page locations; the name, stripped of spaces, becomes
        ' part of the generated control IDs.
        sql = "SELECT [ContentUnitDescription], [ContentUnitType], [IndexPageLocation], [StoryPageLocation] " _
            & "FROM [ContentUnitDefinition] " _
            & "WHERE ContentUnitDefinitionID = @cudid"
        Using SqlCMD As New SqlClient.SqlCommand(sql, New SqlClient.SqlConnection(ConnectionString))
            SqlCMD.Parameters.AddWithValue("@cudid", cudid)
            SqlCMD.Connection.Open()
            Dim dr As SqlClient.SqlDataReader = SqlCMD.ExecuteReader()
            ' When no definition matches (for example cud resolved to 0 with no such row), cutype
            ' stays 0, none of the visibility settings below are applied, and generation still
            ' runs with an empty name.
            If dr.Read() Then
                spacelesscontentunitdescription = RemoveSpaces(CStr(dr("contentunitdescription")))
                If Not IsDBNull(dr("IndexPageLocation")) Then
                    IndexLocation = CType(dr("IndexPageLocation"), String)
                Else
                    ' Default page names used in the instructions when the definition stores no
                    ' location.
                    IndexLocation="Index Page"
                End If
                If Not IsDBNull(dr("StoryPageLocation")) Then
                    StoryDetailLocation = CType(dr("StoryPageLocation"), String)
                Else
                    StoryDetailLocation="Article Detail Page"
                End If

                ' Type 2 gets repeater markup for the index page, controls for the detail page and
                ' per-story code-behind in VB and C#. Every other type gets page controls plus
                ' helper functions in both languages.
                If dr("contentunittype") = 2 Then
                    cutype = 2
                    ltIndexTitle.Visible = true
                    ltContentTitle.Text = "Code to be placed in content area of <b>" & StoryDetailLocation & "</b>"
                    ltContentTitle.Visible = True
                    txtIndexCode.Visible = true
                    txtContentCode.Visible = True
                    ltCodeBehindTitle.Text = "If VB, codebehind code is to be placed in Page_Load of <b>" & StoryDetailLocation & ".vb</b>"
                    ltCodeBehindTitle.Visible = True
                    txtCodeBehindCode.Visible = True
                    ltIndexTitle.Text = "Code to be placed in the desired index area of <b>" & IndexLocation & "</b>"
                    ltCodeBehindCTitle.Text = "If C#, codebehind code is to be placed in Page_Load of <b>" & StoryDetailLocation & ".cs</b>"
                    txtCodeBehindCodeC.Visible = True
                    ltCodeBehindC2Title.Visible = false
                    txtCodeBehindCodeC2.Visible = False

                Else
                    ' Non-type-2 units have no repeater code to show, so the index box is hidden
                    ' and the VB and C# helper panels are shown, sized for the longer helper code.
                    cutype=1
                    ltIndexTitle.Visible = false
                    ltContentTitle.Text = "Code to be placed in content area of <b>" & IndexLocation & "</b>"
                    ltContentTitle.Visible = true
                    txtIndexCode.Visible = False
                    txtContentCode.Visible = True
                    txtContentCode.Height = Unit.Pixel(50)
                    ltCodeBehindTitle.Text = "The following code should be added to the Page_Load routine of <b>" & IndexLocation & ".vb</b>"
                    ltCodeBehindTitle.Visible = true
                    txtCodeBehindCode.Visible = True
                    txtCodeBehindCode.Height = Unit.Pixel(50)
                    ltIndexTitle.Text = "Code to be placed in <b>" & IndexLocation & "</b>"
                    ltCodeBehindCTitle.Text = "VB: Make sure that the following functions are in the page class or a base class"
                    txtCodeBehindCodeC.Height = Unit.Pixel(450)
                    txtCodeBehindCodeC.Visible = True
                    ltCodeBehindC2Title.Visible = True
                    txtCodeBehindCodeC2.Visible = True
                    txtCodeBehindCodeC2.Height = Unit.Pixel(450)
                    ltCodeBehindC2Title.Text = "C#: Make sure that the following functions are in the page class or a base class"

                End If
                dr.Close()
            End If
        End Using

        ' Markup for a data source that lists the body and StoryOrder of the definition's
        ' lowest-numbered content unit, highest StoryOrder first. Example: description "Top
        ' Stories" with cud 12 gives ID "dsTopStories" and "...WHERE ContentUnitDefinitionID = 12)
        ' ORDER BY StoryOrder desc".
        dssource = "<asp:SqlDataSource ID = ""ds" & spacelesscontentunitdescription _
                & """ runat=""server""  " _
                & "ConnectionString=""<%$ ConnectionStrings:ConnectionString %>"" " _
                & "SelectCommand = """ _
                & "SELECT body,StoryOrder " _
                & "FROM Content WHERE ContentUnitID = " _
                & "(SELECT MIN(ContentUnitID) FROM ContentUnit WHERE ContentUnitDefinitionID = " _
                & cudid & ") ORDER BY StoryOrder desc"">" _
                & "</asp:SqlDataSource>"
        ' The repeater is tied to that data source through the shared name, for example
        ' "rptTopStories" with DataSourceID "dsTopStories". Its item template is filled in the
        ' unit loop and closed after it.
        reptname = dssource & "<asp:Repeater ID = ""rpt" _
                & spacelesscontentunitdescription _
                & """ runat=""server"" DataSourceID=""ds" _
                & spacelesscontentunitdescription _
                & """>" & linebreaks

        'this is what will go in the content body
        reptname &= "<itemtemplate>" & linebreaks
        ' Only type 2 emits code that reads the story number "sid" from the query string; for
        ' other types both strings are later replaced wholesale.
        If cutype = 2 Then
            getLCMStextC = "{" & linebreaks _
                & "int sid = double.Parse(Request.QueryString[""sid""].Replace(""'"", """"));" & linebreaks
            getLCMStext = "Dim sid As Integer = Val(Replace(Request.QueryString(""sid""), ""'"", """"))" & linebreaks
        End If


        getLCMStext &= "Dim ConnectionString As String = System.Configuration.ConfigurationManager.ConnectionStrings(""ConnectionString"").ToString()" & linebreaks

        ' Opens the string literal for the generated SELECT. Each unit appends one subquery
        ' column, and the list is closed with the FROM clause after the loop.
        getLCMStext &= "Dim SQL As String = ""SELECT TOP (1) "
        getLCMStextC &= "string ConnectionString = System.Configuration.ConfigurationManager.ConnectionStrings(""ConnectionString"").ToString();" & linebreaks

        getLCMStextC &= "string SQL = ""SELECT TOP (1) "

        'get the content units, in line order, for this ContentUnitDefinitionID
        sql = "SELECT [ContentUnitID], [UnitLabel], [contenttype] " _
            & "FROM [ContentUnit] " _
            & "WHERE ContentUnitDefinitionID = @cudid" _
            & " ORDER BY [lineorder]"


        ' Units are read in lineorder, so the generated columns, controls and field assignments
        ' keep the defined order.
        Using SqlCMD As New SqlClient.SqlCommand(sql, New SqlClient.SqlConnection(ConnectionString))
            SqlCMD.Parameters.AddWithValue("@cudid", cudid)
            SqlCMD.Connection.Open()
            Dim dr As SqlClient.SqlDataReader = SqlCMD.ExecuteReader()
            Do While dr.Read()
                ' After the loop, contenttype, curcontentunitid and spacelessunitlabel still hold
                ' the last unit's values, and the single-unit branch below relies on them.
                contenttype = dr("contenttype")
                controldeclarations = String.Empty
                ' iterate for each content unit
                fieldlabel=""
                curcontentunitid = CStr(dr("ContentUnitID"))
                spacelessunitlabel = RemoveSpaces(CStr(dr("UnitLabel")))
                Select Case contenttype

                    ' Types 1 to 4 render as a Literal whose Text is set from the HTML-decoded
                    ' Body of that unit's Content row.
                    Case 1, 2, 3, 4
                        body = "<asp:Literal id=""lt" & spacelessunitlabel _
                            & """ Runat=""server""></asp:Literal>" & linebreaks

                        ' One generated assignment per unit, placed inside the generated dr.Read()
                        ' block. The column name must match the alias the unit's subquery below
                        ' produces, so both use the same spaceless label.
                        updatefieldsection = updatefieldsection & "        If Not IsDBNull(dr(""" & spacelessunitlabel _
                                                    & """)) Then lt" & spacelessunitlabel _
                                                    & ".Text = Server.HtmlDecode(dr(""" & spacelessunitlabel _
                                                    & """))" & linebreaks
                        updatefieldsectionC = updatefieldsectionC _
                            & "        if (!(dr(""" _
                            & spacelessunitlabel _
                            & """) == System.DBNull.Value)) " & "lt" & spacelessunitlabel _
                            & ".Text = Server.HtmlDecode(dr(""" _
                            & spacelessunitlabel _
                            & """));" _
                            & linebreaks

                        ' Every unit after the first opens a new string literal, because the
                        ' previous unit's line ended with a closing quote and a line continuation.
                        ' The first unit instead continues the literal opened by "SELECT TOP (1)
                        ' ".
                        If Not isholding Then
                            getLCMStext &= """"
                            getLCMStextC &= """"
                        End If
                        ' Unit 7 labelled "Title" yields: (SELECT Body FROM [Content] AS C7 WHERE
                        ' (StoryOrder = " & sid & ") AND (ContentUnitID = 7)) AS [Title]," & _.
                        ' The sid concatenation stays in the generated text so that the generated
                        ' page inserts its own story number.
                        getLCMStext &= "(SELECT Body FROM [Content] AS C" & curcontentunitid _
                            & " WHERE (StoryOrder = "" & sid & "") AND (ContentUnitID = " & curcontentunitid & ")) AS [" _
                            & spacelessunitlabel & "],"" & _" & linebreaks

                        getLCMStextC &= "(SELECT Body FROM [Content] AS C" & curcontentunitid _
                            & " WHERE (StoryOrder = "" & sid & "") AND (ContentUnitID = " & curcontentunitid & ")) AS [" _
                            & spacelessunitlabel & "],\n"" +" & linebreaks

                    ' Type 5 renders as an Image. Its subquery returns the ContentID instead of
                    ' the Body, and the generated code passes that ID as "cid" to
                    ' images/getimage.aspx.
                    Case 5
                        body = "<asp:Image ID=""im" & spacelessunitlabel _
                            & """ runat=""server"" />" & linebreaks
                        updatefieldsection = updatefieldsection _
                            & "        If Not IsDBNull(dr(""" _
                            & spacelessunitlabel _
                            & """)) Then im" _
                            & spacelessunitlabel _
                            & ".ImageURL = ""images/getimage.aspx?cid="" & dr(""" _
                            & spacelessunitlabel _
                            & """)" _
                            & linebreaks

                        updatefieldsectionC = updatefieldsectionC _
                            & "        if (!(dr(""" _
                            & spacelessunitlabel _
                            & """) == System.DBNull.Value)) " & "im" & spacelessunitlabel _
                            & ".ImageURL = ""images/getimage.aspx?cid="" & dr(""" _
                            & spacelessunitlabel _
                            & """);" _
                            & linebreaks

                        If Not isholding Then
                            getLCMStext = getLCMStext & """"
                            getLCMStextC = getLCMStextC & """"
                        End If

                        getLCMStext = getLCMStext _
                            & "(SELECT ContentID FROM [Content] AS C" & curcontentunitid _
                            & " WHERE (StoryOrder = "" & sid & "") AND (ContentUnitID = " & curcontentunitid _
                            & ")) AS [" & spacelessunitlabel _
                            & "],"" & _" _
                            & linebreaks

                        getLCMStextC &= "(SELECT ContentID FROM [Content] AS C" & curcontentunitid _
                            & " WHERE (StoryOrder = "" & sid & "") AND (ContentUnitID = " & curcontentunitid _
                            & ")) AS [" & spacelessunitlabel _
                            & "],\n"" & +" & linebreaks


                End Select
                ' Only the first unit in lineorder feeds the repeater. Each item shows the row's
                ' body as a link to the detail page, with StoryOrder as the sid value; for
                ' example, location "story.aspx" and StoryOrder 3 give href "story.aspx?sid=3".
                If isholding Then
                    reptname += "<!--" & dr("UnitLabel") & "--><a href=""" & StoryDetailLocation & "?sid=<%#Eval(""StoryOrder"") %>""><%#Eval(""body"") %></a><br />" & linebreaks
                    isholding = False
                End If

                ' Every unit contributes its control markup, preceded by an HTML comment holding
                ' the label as stored, spaces included, so the pasted controls can be told apart.
                contentunits += "<!--" & dr("UnitLabel") & "-->" & body & "<br />" & linebreaks
            Loop

            dr.Close()
            dr = Nothing
        End Using

        ' For single-unit types, the multi-column query is replaced by one line that calls helper
        ' functions for the last unit read. The helpers themselves are emitted separately in VB
        ' (getLCMStextC) and C# (csbody).
        If cutype = 1 Then
            getLCMStext = Replace(getLCMStext, "(StoryOrder = "" & sid & "") AND ", "")

            getLCMStextC = Replace(getLCMStextC, "(StoryOrder = "" & sid & "") AND ", "")

            ' Values below 5 get GetLCMStext; 5 and above get GetLCMSimage. Example: unit 9
            ' labelled "Banner" of type 5 yields imBanner.ImageURL = "getimage.aspx?cid=" &
            ' GetLCMSimage(9) & "".
            If contenttype < 5 Then
                getLCMStext = "lt" & spacelessunitlabel & ".Text = GetLCMStext(" & curcontentunitid & ")" & linebreaks
            Else
                getLCMStext = "im" & spacelessunitlabel & ".ImageURL = ""getimage.aspx?cid="" & GetLCMSimage(" & curcontentunitid & ") & """ & linebreaks
            End If

            ' Despite the C suffix, this string now holds VB source; it appears under the "VB:"
            ' title set earlier for non-type-2 units.
            getLCMStextC = "Protected Function GetLCMStext(ByVal cuid As Integer) As String" & linebreaks
            getLCMStextC = getLCMStextC & "    Dim ConnectionString As String = System.Configuration.ConfigurationManager.ConnectionStrings(""ConnectionString"").ToString()" & linebreaks
            getLCMStextC = getLCMStextC & "    Dim SQL As String = ""SELECT Body FROM [Content] WHERE (ContentUnitID = "" & CStr(cuid) & "")""" & linebreaks
            getLCMStextC = getLCMStextC & "    Using sqlCMD As New SqlClient.SqlCommand(SQL, New SqlClient.SqlConnection(ConnectionString))" & linebreaks
            getLCMStextC = getLCMStextC & "        sqlCMD.Connection.Open()" & linebreaks
            getLCMStextC = getLCMStextC & "        Dim dr As SqlClient.SqlDataReader = sqlCMD.ExecuteReader()" & linebreaks
            getLCMStextC = getLCMStextC & "        If dr.Read() Then" & linebreaks
            ' In the generated function the result stays Nothing when no Content row exists for
            ' the unit or its Body is null.
            getLCMStextC = getLCMStextC & "            If Not IsDBNull(dr(""Body"")) Then GetLCMStext = Server.HtmlDecode(dr(""Body""))" & linebreaks
            getLCMStextC = getLCMStextC & "        End If" & linebreaks
            getLCMStextC = getLCMStextC & "        dr.Close()" & linebreaks
            getLCMStextC = getLCMStextC & "        dr = Nothing" & linebreaks
            getLCMStextC = getLCMStextC & "    End Using" & linebreaks
            getLCMStextC = getLCMStextC & "End Function" & linebreaks
            getLCMStextC = getLCMStextC & linebreaks
            getLCMStextC = getLCMStextC & "Protected Function GetLCMSimage(ByVal cuid As Integer) As String" & linebreaks
            getLCMStextC = getLCMStextC & "    Dim ConnectionString As String = System.Configuration.ConfigurationManager.ConnectionStrings(""ConnectionString"").ToString()" & linebreaks
            getLCMStextC = getLCMStextC & "    Dim SQL As String = ""SELECT ContentID FROM [Content] WHERE (ContentUnitID = "" & CStr(cuid) & "")""" & linebreaks
            getLCMStextC = getLCMStextC & "    Using sqlCMD As New SqlClient.SqlCommand(SQL, New SqlClient.SqlConnection(ConnectionString))" & linebreaks
            getLCMStextC = getLCMStextC & "        sqlCMD.Connection.Open()" & linebreaks
            getLCMStextC = getLCMStextC & "        Dim dr As SqlClient.SqlDataReader = sqlCMD.ExecuteReader()" & linebreaks
            getLCMStextC = getLCMStextC & "        If dr.Read() Then" & linebreaks
            getLCMStextC = getLCMStextC & "            If Not IsDBNull(dr(""ContentID"")) Then GetLCMSimage = CStr(dr(""ContentID""))" & linebreaks
            getLCMStextC = getLCMStextC & "        End If" & linebreaks
            getLCMStextC = getLCMStextC & "        dr.Close()" & linebreaks
            getLCMStextC = getLCMStextC & "        dr = Nothing" & linebreaks
            getLCMStextC = getLCMStextC & "    End Using" & linebreaks
            getLCMStextC = getLCMStextC & "End Function" & linebreaks

            ' C# counterpart of the two helpers, shown in the second helper panel; each helper
            ' reads the first Content row returned for the given unit ID.
            csbody = "protected string GetLCMStext(int cuid)" & linebreaks
            csbody = csbody & "{" & linebreaks
            csbody = csbody & "    string functionReturnValue = null;" & linebreaks
            csbody = csbody & "    string ConnectionString = System.Configuration.ConfigurationManager.ConnectionStrings(""ConnectionString"").ToString();" & linebreaks
            csbody = csbody & "    string SQL = ""SELECT Body FROM [Content] WHERE (ContentUnitID = "" + (string)cuid + "")"";" & linebreaks
            csbody = csbody & "    using (SqlClient.SqlCommand sqlCMD = new SqlClient.SqlCommand(SQL, new SqlClient.SqlConnection(ConnectionString))) {" & linebreaks
            csbody = csbody & "        sqlCMD.Connection.Open();" & linebreaks
            csbody = csbody & "        SqlClient.SqlDataReader dr = sqlCMD.ExecuteReader();" & linebreaks
            csbody = csbody & "        if (dr.Read()) {" & linebreaks
            csbody = csbody & "            if (!(dr(""Body"") == System.DBNull.Value)) functionReturnValue = Server.HtmlDecode(dr(""Body""));" & linebreaks
            csbody = csbody & "        }" & linebreaks
            csbody = csbody & "        dr.Close();" & linebreaks
            csbody = csbody & "        dr = null;" & linebreaks
            csbody = csbody & "    }" & linebreaks
            csbody = csbody & "    return functionReturnValue;" & linebreaks
            csbody = csbody & "}" & linebreaks
            csbody = csbody & "protected string GetLCMSimage(int cuid)" & linebreaks
            csbody = csbody & "{" & linebreaks
            csbody = csbody & "    string functionReturnValue = null;" & linebreaks
            csbody = csbody & "    string ConnectionString = System.Configuration.ConfigurationManager.ConnectionStrings(""ConnectionString"").ToString();" & linebreaks
            csbody = csbody & "    string SQL = ""SELECT ContentID FROM [Content] WHERE (ContentUnitID = "" + (string)cuid + "")"";" & linebreaks
            csbody = csbody & "    using (SqlClient.SqlCommand sqlCMD = new SqlClient.SqlCommand(SQL, new SqlClient.SqlConnection(ConnectionString))) {" & linebreaks
            csbody = csbody & "        sqlCMD.Connection.Open();" & linebreaks
            csbody = csbody & "        SqlClient.SqlDataReader dr = sqlCMD.ExecuteReader();" & linebreaks
            csbody = csbody & "        if (dr.Read()) {" & linebreaks
            csbody = csbody & "            if (!(dr(""ContentID"") == System.DBNull.Value)) functionReturnValue = (string)dr(""ContentID"");" & linebreaks
            csbody = csbody & "        }" & linebreaks
            csbody = csbody & "        dr.Close();" & linebreaks
            csbody = csbody & "        dr = null;" & linebreaks
            csbody = csbody & "    }" & linebreaks
            csbody = csbody & "    return functionReturnValue;" & linebreaks
            csbody = csbody & "}" & linebreaks

        Else

            ' Each unit line ends with ]," followed by " & _" and a CRLF, nine characters in all.
            ' Dropping the last eight leaves the final alias's closing bracket, and the FROM
            ' clause is then appended on its own continued line. For units 7 and 8 the SQL ends
            ' ...AS [Photo] " & _ and then " FROM [content] As C0".
            getLCMStext = Left(getLCMStext, Len(getLCMStext) - 8) & " "" & _" & vbCrLf & """ FROM [content] As C0""" & vbCrLf
            getLCMStext = getLCMStext & "Using sqlCMD As New SqlClient.SqlCommand(SQL, New SqlClient.SqlConnection(ConnectionString))" & linebreaks
            getLCMStext = getLCMStext & "    sqlCMD.Connection.Open()" & linebreaks
            getLCMStext = getLCMStext & "    Dim dr As SqlClient.SqlDataReader = sqlCMD.ExecuteReader()" & linebreaks
            getLCMStext = getLCMStext & "    If dr.Read() then" & linebreaks
            ' The field assignments collected in the loop go inside the generated If dr.Read()
            ' block, so they run against the single row of the TOP (1) query.
            getLCMStext &= updatefieldsection
            getLCMStext = getLCMStext & "    End If" & linebreaks
            getLCMStext = getLCMStext & "    dr.Close()" & linebreaks
            getLCMStext = getLCMStext & "    dr = Nothing" & linebreaks

            getLCMStext = getLCMStext & "End Using" & linebreaks

            ' The C# variant drops the last five characters of the final unit line before
            ' appending the FROM clause and the reading block. For a text unit these are the
            ' closing quote, space, plus sign and CRLF.
            getLCMStextC = Left(getLCMStextC, Len(getLCMStextC) - 5) & """ +" & vbCrLf & """ FROM [content] As C0"";" & vbCrLf
            getLCMStextC = getLCMStextC & "using (SqlClient.SqlCommand sqlCMD = new SqlClient.SqlCommand(SQL, new SqlClient.SqlConnection(ConnectionString))) {" & linebreaks
            getLCMStextC = getLCMStextC & "    sqlCMD.Connection.Open();" & linebreaks
            getLCMStextC = getLCMStextC & "    SqlClient.SqlDataReader dr = sqlCMD.ExecuteReader();" & linebreaks
            getLCMStextC = getLCMStextC & "    if (dr.Read()) {" & linebreaks
            getLCMStextC = getLCMStextC & updatefieldsectionC & linebreaks
            getLCMStextC = getLCMStextC & "    }" & linebreaks
            getLCMStextC = getLCMStextC & "    dr.Close();" & linebreaks
            getLCMStextC = getLCMStextC & "    dr = null;" & linebreaks
            getLCMStextC = getLCMStextC & "}" & linebreaks
            ' The second brace closes the one opened before the sid line at the start of this
            ' string.
            getLCMStextC = getLCMStextC & "}" & linebreaks

        End If

        ' Each string goes to its fixed text box. If the unit loop read no rows, the boxes receive
        ' only the fixed scaffolding.
        txtCodeBehindCodeC.Text = getLCMStextC
        reptname &= "</itemtemplate>" & linebreaks
        reptname &= "</asp:Repeater>" & linebreaks

        txtIndexCode.Text = reptname
        txtContentCode.Text = contentunits
        txtCodeBehindCode.Text = getLCMStext
        txtCodeBehindCodeC2.Text = csbody

    End Sub

    ''' <summary>
    ''' Removes only space characters, so tabs and other whitespace stay; "Top Stories" becomes
    ''' "TopStories". The result is used in generated control IDs and column aliases. For empty
    ''' input nospaces is never assigned, so Nothing is returned.
    ''' </summary>
    Private Function RemoveSpaces(ByVal spacedstring As String) As String

        Dim cur As Integer
        Dim nospaces As String

        For cur = 1 To Len(spacedstring)
            If Mid(spacedstring, cur, 1) <> " " Then
                nospaces = nospaces & Mid(spacedstring, cur, 1)
            End If
        Next

        Return nospaces
    End Function
    ''' <summary>
    ''' Reads the "Serial" value from a fixed key under HKEY_LOCAL_MACHINE. It returns Nothing when
    ''' the key or value is absent, and the license check then evaluates that result.
    ''' </summary>
    Private Function ReadSerialNumber() As String
        Dim SerialNumber As String

        SerialNumber = GetRegValue(RegistryHive.LocalMachine, "SOFTWARE\Logical Developers\Logical CMS\1.1", "Serial")

        Return SerialNumber
    End Function
#End Region

#Region "GetRegValue"
    'Purpose: Check for a Serial Number in the Registry and return it
    Public Function GetRegValue(ByVal thisHive As RegistryHive, _
                                   ByVal thisKey As String, _
                                   ByVal thisValueName As String) _
                                   As String

        ' The Select below maps the enum onto the matching static root key. For an unlisted value
        ' currentHive stays Nothing, and OpenSubKey then fails inside the Try.
        Dim currentHive As RegistryKey

        ' 2. Select the Hive 
        Select Case thisHive
            Case RegistryHive.ClassesRoot
                currentHive = Registry.ClassesRoot
            Case RegistryHive.CurrentConfig
                currentHive = Registry.CurrentConfig
            Case RegistryHive.CurrentUser
                currentHive = Registry.CurrentUser
            Case RegistryHive.DynData
                currentHive = Registry.DynData
            Case RegistryHive.LocalMachine
                currentHive = Registry.LocalMachine
            Case RegistryHive.PerformanceData
                currentHive = Registry.PerformanceData
            Case RegistryHive.Users
                currentHive = Registry.Users
        End Select


        Dim currentKey As RegistryKey
        Dim currentValue As String
        ' Any exception, including missing registry permission, is swallowed, and the function
        ' returns Nothing just as it does for a missing key or value.
        Try
            currentKey = currentHive.OpenSubKey(thisKey)
            If (Not currentKey Is Nothing) Then
                currentValue = CStr(currentKey.GetValue(thisValueName))
            End If
        Catch ex As Exception
        End Try

        Return currentValue
    End Function  'GetRegValue
#End Region

#Region "Ajax Methods"

    ''' <summary>
    ''' Page method called by name from client script; it forwards to the shared base
    ''' implementation.
    ''' </summary>
    <System.Web.Services.WebMethod()> _
    Public Shared Function GetRecordFieldValue(ByVal tableName As String, ByVal recordID As String, ByVal columnName As String, ByVal title As String, ByVal persist As Boolean, ByVal popupWindowHeight As Integer, ByVal popupWindowWidth As Integer, ByVal popupWindowScrollBar As Boolean) As Object()
        Return GetRecordFieldValue_Base(tableName, recordID, columnName, title, persist, popupWindowHeight, popupWindowWidth, popupWindowScrollBar)
    End Function

    <System.Web.Services.WebMethod()> _
    Public Shared Function GetImage(ByVal tableName As String, ByVal recordID As String, ByVal columnName As String, ByVal title As String, ByVal persist As Boolean, ByVal popupWindowHeight As Integer, ByVal popupWindowWidth As Integer, ByVal popupWindowScrollBar As Boolean) As Object()
        Return GetImage_Base(tableName, recordID, columnName, title, persist, popupWindowHeight, popupWindowWidth, popupWindowScrollBar)
    End Function

#End Region

#Region "Page Event Handlers"

    ''' <summary>
    ''' Empty second Init handler, Overridable so a derived page can hook in; it runs in addition to
    ''' Page_Init.
    ''' </summary>
    Protected Overridable Sub Page_InitializeEventHandlers(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
    End Sub

    Protected Overridable Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Authorization runs on every request, before any data binding, using the roles from
        ' GetAuthorizedRoles.
        Me.Authorize(Me.GetAuthorizedRoles())
        If Not Me.IsPostBack Then
            Me.ValidationSummary1.HeaderText = GetResourceValue("ValidationSummaryHeaderText", "CMSPro")
            LoadData()
        ElseIf Me.Request("__EVENTTARGET") = "ChildWindowPostBack" Then
            Try
                BaseClasses.Utils.DbUtils.StartTransaction()
                Me.DataBind()
            Catch ex As Exception
                BaseClasses.Utils.MiscUtils.RegisterJScriptAlert(Me, "Page_Load_Error_Message", ex.Message)
            Finally
                BaseClasses.Utils.DbUtils.EndTransaction()
            End Try
        End If
    End Sub

#End Region

#Region "Ajax Base Methods"

    Public Shared Function GetRecordFieldValue_Base(ByVal tableName As String, ByVal recordID As String, ByVal columnName As String, ByVal title As String, ByVal persist As Boolean, ByVal popupWindowHeight As Integer, ByVal popupWindowWidth As Integer, ByVal popupWindowScrollBar As Boolean) As Object()
        Dim fieldValue As String = BaseClasses.Utils.MiscUtils.GetFieldData(tableName, recordID, columnName)
        fieldValue = BaseClasses.Utils.NetUtils.EncodeStringForHtmlDisplay(fieldValue)

        ' The result order is title, value, persist, width, height, scrollbar, Nothing. Width
        ' comes before height even though the parameters list height first, so callers must unpack
        ' by this order.
        GetRecordFieldValue_Base = New Object() {title, fieldValue, persist, popupWindowWidth, popupWindowHeight, popupWindowScrollBar, Nothing}
    End Function
    Public Shared Function GetImage_Base(ByVal tableName As String, ByVal recordID As String, ByVal columnName As String, ByVal title As String, ByVal persist As Boolean, ByVal popupWindowHeight As Integer, ByVal popupWindowWidth As Integer, ByVal popupWindowScrollBar As Boolean) As Object()
        ' No data is read here; the returned tag makes the browser fetch the field from the shared
        ' export page, with table, field and record passed in its query string.
        Dim contentstring As String = "<IMG src =""../Shared/ExportFieldValue.aspx?Table=" _
                                        & tableName & "&Field=" & columnName _
                                        & "&Record=" & recordID & """/>"
        GetImage_Base = New Object() {title, contentstring, persist, popupWindowWidth, popupWindowHeight, popupWindowScrollBar, Nothing}
    End Function
#End Region

#Region "Base Methods"
    ''' <summary>
    ''' StartTransaction and EndTransaction share the same IsPostBack test, so a started transaction
    ''' is ended in Finally even when DataBind throws.
    ''' </summary>
    Public Sub LoadData_Base()
        Try
            If Not Me.IsPostBack Then
                BaseClasses.Utils.DbUtils.StartTransaction()
                Me.DataBind()
            End If

        Catch ex As Exception
            BaseClasses.Utils.MiscUtils.RegisterJScriptAlert(Me, "Page_Load_Error_Message", ex.Message)
        Finally
            If Not Me.IsPostBack Then
                BaseClasses.Utils.DbUtils.EndTransaction()
            End If
        End Try
    End Sub

#End Region
End Class
#End Region
