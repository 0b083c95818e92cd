' Loads a Crystal report named on the command line and shows it in the viewer. Start_Load drives
' the process: it splits the command-line text on "[" into eight positional values and uses them
' to open SQL Server. From the BOM50703 table it reads zoom, paper orientation and group-tree
' settings. It points every table in the report and its subreports at the same database, then
' fills report parameters from ranges in BOM50705 and BOM50706. The CodeLocation field is shared
' by all methods; each step sets it first, so the error box names the last step that began. The
' helper functions repeat parts of Load on a given ReportDocument and need the fields Load fills.
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared

Partial Public Class HZCrystalViewer
    Dim Count As Integer
    Dim strCompTest As Char
    Dim conn As New System.Data.SqlClient.SqlConnection
    Dim mySelectString As String
    Dim FromRange As String
    Dim ToRange As String
    Dim andSelectText As String
    Dim orSelectText As String
    Dim rptSelectText As String
    Dim andRptSelectText As String
    Dim AddorFilter As String
    Dim blankstring As String
    Dim DateType As String
    ''' <summary>
    ''' Set from command-line argument 0 and checked with File.Exists before the report is loaded
    ''' from it.
    ''' </summary>
    Dim ReportLocation As String
    ''' <summary>
    ''' This field and the ones down to ReportName hold command-line arguments 1 to 7, in
    ''' declaration order except CompName (3) and Password (4). They stay Nothing until Start_Load
    ''' runs.
    ''' </summary>
    Dim DataSourceName As String
    Dim UserID As String
    Dim CompName As String
    Dim Password As String
    Dim Database As String
    Dim ReportOption As String
    Dim ReportName As String
    ''' <summary>
    ''' Built once in Start_Load from the arguments and assigned to the logon info of every report
    ''' and subreport table.
    ''' </summary>
    Dim crConnectioninfo As New CrystalDecisions.Shared.ConnectionInfo
    ''' <summary>
    ''' Built in Start_Load. ReportSelection opens its connections with it, so it works only after
    ''' Load has set this string.
    ''' </summary>
    Dim myConnectionString As String
    ''' <summary>
    ''' Holds a progress label that every Catch appends to its message box text.
    ''' </summary>
    Dim CodeLocation As String
    ''' <summary>
    ''' The panels below are filled and added to this bar by CreateStatusBar.
    ''' </summary>
    Protected mainStatusBar As New System.Windows.Forms.StatusBar
    Protected StatusPanelDsn As New System.Windows.Forms.StatusBarPanel
    Protected StatusPanelDatabase As New System.Windows.Forms.StatusBarPanel
    Protected StatusPanelUser As New System.Windows.Forms.StatusBarPanel
    Protected StatusPanelReport As New System.Windows.Forms.StatusBarPanel
    Protected StatusPanelReportName As New System.Windows.Forms.StatusBarPanel
    Protected StatusPanelDate As New System.Windows.Forms.StatusBarPanel

    ''' <summary>
    ''' WinForms and the Crystal viewer control need the UI thread to run in a single-threaded
    ''' apartment.
    ''' </summary>
    <STAThread()>
    Public Shared Sub Main()
        ' My.Forms supplies the default instance, and its constructor runs InitializeComponent
        ' before Load fires.
        ' Form1 is that same running viewer, which the toolbox reads and fills.
        Form1 = My.Forms.HZCrystalViewer
        Application.Run(My.Forms.HZCrystalViewer)

    End Sub

    Public Sub New()
        MyBase.New()

        InitializeComponent()


    End Sub

    ''' <summary>
    ''' These getters have no As clause, so each one returns Object. Before Start_Load has read the
    ''' arguments, each returns Nothing.
    ''' </summary>
    Function GetDatabase()
        GetDatabase = Database
    End Function
    Function GetUserID()
        GetUserID = UserID
    End Function
    Function GetReportLocation()
        GetReportLocation = ReportLocation
    End Function
    Function GetDataSourceName()
        GetDataSourceName = DataSourceName
    End Function
    Function GetPassword()
        GetPassword = Password
    End Function
    Function GetCompanyName()
        GetCompanyName = CompName
    End Function
    ''' <summary>
    ''' Only copies the name into the text box. With no return statement, the function returns
    ''' Nothing.
    ''' </summary>
    Friend Function SetUser(ByVal UserName As String)
        Me.txtUserName.Text = UserName
    End Function
    ''' <summary>
    ''' Runs the whole load in order: arguments, file check, connection info, status bar, display
    ''' settings, table logon, parameter ranges, fixed parameters, then display. Any exception stops
    ''' the remaining steps and shows one message box, and the form stays open.
    ''' </summary>
    Sub Start_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Dim report As New CrystalDecisions.CrystalReports.Engine.ReportDocument

        Try

            'Check to see that report exists

            'Assign runtime variables to the command line parameters and
            'write to label fields on the screen.
            CodeLocation = "Starting Load"
            ' Each call parses the command line again. If there are fewer than eight pieces, the
            ' indexing throws, and the Catch reports the most recent CodeLocation. From argument 2
            ' on, that is still "Finished GetcmdLineArgs(1)".
            ReportLocation = GetCmdLineArgs()(0) 'Basically the directory and report name
            CodeLocation = "Finished GetcmdLineArgs(0)"
            DataSourceName = GetCmdLineArgs()(1)
            CodeLocation = "Finished GetcmdLineArgs(1)"
            UserID = GetCmdLineArgs()(2)
            CompName = GetCmdLineArgs()(3)
            Password = GetCmdLineArgs()(4)
            Database = GetCmdLineArgs()(5)
            ReportOption = GetCmdLineArgs()(6)
            ReportName = GetCmdLineArgs()(7)

            ' Returns before any database work, so the viewer stays empty and the status bar is
            ' never built.
            If System.IO.File.Exists(ReportLocation) = False Then
                MsgBox("File does not exist at " & ReportLocation & ".  Edit the report table directory or file name")
                Exit Sub
            End If
            CodeLocation = "ConnectionInfo Object"

            '------------------------------------
            With crConnectioninfo
                ' DSN argument used as the server name. The same four values also make up
                ' myConnectionString below.
                .ServerName = DataSourceName
                .UserID = UserID
                .Password = Password
                .DatabaseName = Database
            End With
            ' CreateStatusBar copies the argument fields into panel text, so it has to run after
            ' they are assigned.
            CodeLocation = "Setting values at bottom of viewer"

            '------------------------------------
            CreateStatusBar()

            '------------------------------------
            Dim oVersionInfo As System.Diagnostics.FileVersionInfo
            oVersionInfo = System.Diagnostics.FileVersionInfo.GetVersionInfo(Application.ExecutablePath)
            ' The title shows the executable's file version as major.minor.build; the revision
            ' part is left out.
            Me.Text = "Horizons Report Viewer - v" & oVersionInfo.FileMajorPart.ToString & "." & oVersionInfo.FileMinorPart.ToString & "." & oVersionInfo.FileBuildPart.ToString
            '-------------------------------------

            CodeLocation = "Setting Connection String"
            'Assign connection string
            myConnectionString = "Database=" & Database & ";Data Source=" & DataSourceName & ";User ID=" & UserID
            myConnectionString = myConnectionString & ";Password=" & Password
            ' Integrated Security=false makes the connection log in with the user ID and password
            ' above. Persist Security Info=no keeps the password out of ConnectionString once the
            ' connection is open.
            myConnectionString = myConnectionString & ";Integrated Security=false;Persist Security Info = no"

            Dim conn2 As New System.Data.SqlClient.SqlConnection(myConnectionString)
            Dim SelectString As String

            CodeLocation = "Opening Connection String"
            conn2.Open()
            Dim r As SqlClient.SqlDataReader

            CodeLocation = "Getting Report Info From table"
            'Get the ViewMode, Viewtype, and GroupTree Display information
            SelectString = "SELECT cast(ViewMode as int),cast(viewtype as int),cast(showgroupby as int) FROM BOM50703 where RPRTNAME = @ReportName"
            ' The three casts give integer columns: 0 is the zoom, 1 is the landscape flag and 2
            ' is the group-tree flag.
            Dim command2 As New SqlClient.SqlCommand(SelectString, conn2)
            command2.Parameters.AddWithValue("@ReportName", ReportName)
            r = command2.ExecuteReader()
            ' The result of Read is not checked. If there is no row for the report name, the
            ' GetValue call below throws, and the message then names the BOM50703 check set at the
            ' next step.
            r.Read()

            CodeLocation = "Setting the Group Tree Button - Check to see that '" & ReportName & "; exists in the BOM50703 table."
            ' The int becomes a string before CBool, so "0" gives False and any other number, such
            ' as "1", gives True.
            CrystalReportViewer1.DisplayGroupTree = CBool(r.GetValue(2).ToString)

            CodeLocation = "Loading the report"
            'Load the report
            report.Load(ReportLocation)
            CodeLocation = "Setting the Paper Orientation"
            ' A non-zero viewtype gives landscape and zero gives portrait.
            If CBool(r.GetSqlInt32(1).ToString) = True Then
                report.PrintOptions.PaperOrientation = CrystalDecisions.Shared.PaperOrientation.Landscape
            Else
                report.PrintOptions.PaperOrientation = CrystalDecisions.Shared.PaperOrientation.Portrait
            End If
            CodeLocation = "Setting the Zoom"
            Dim ReportZoom As Integer
            ' The string form of the int is converted back to Integer on assignment. A stored 75
            ' gives 75 percent zoom, and 0 becomes 100.
            ReportZoom = r.GetSqlInt32(0).ToString
            If ReportZoom = 0 Then
                ReportZoom = 100
            End If

            ' The reader is closed before its connection, and conn2 is opened again further down
            ' for the parameter query.
            r.Close()

            conn2.Close()

            '*************************
            'Security Functions
            '**************************
            CodeLocation = "Security Functions"

            Dim reportTabs As Tables
            Dim theTable As Table
            Dim crTableLogOnInfo As TableLogOnInfo
            ' Starts at the main report's database. Later it is reassigned to each subreport's
            ' database.
            Dim CrDatabase As CrystalDecisions.CrystalReports.Engine.Database = report.Database
            Dim crSections As Sections
            Dim crSection As Section
            Dim crReportObjects As ReportObjects
            Dim crReportObject As ReportObject
            Dim crSubReportObject As SubreportObject
            Dim crSubreportDocument As New ReportDocument

            reportTabs = CrDatabase.Tables

            CodeLocation = "Looping through tables in report, assigning logon info"
            ' Every table gets the shared connection info and a location qualified with the
            ' database. Database "DB1" and table "T" give "DB1.dbo.T".
            For Each theTable In reportTabs
                crTableLogOnInfo = theTable.LogOnInfo
                crTableLogOnInfo.ConnectionInfo = crConnectioninfo
                theTable.ApplyLogOnInfo(crTableLogOnInfo)


                theTable.Location = Database & ".dbo." & theTable.Name
            Next

            ' Get the collection of sections in the report 
            ' Each section contains a collection of report objects.
            crSections = report.ReportDefinition.Sections

            ' Loop through each section and look for a subreport in the 
            ' reportobjects collection. 

            CodeLocation = "Looping through each section/subreports, setting security info"
            ' Looks only at report objects directly in the main report's sections. Each subreport
            ' found is opened and its tables get the same logon and location.
            For Each crSection In crSections
                crReportObjects = crSection.ReportObjects

                For Each crReportObject In crReportObjects
                    If crReportObject.Kind = ReportObjectKind.SubreportObject Then
                        crSubReportObject = CType(crReportObject, SubreportObject)

                        ' You must use the OpenSubreport method to get 
                        ' a handle on the subreport as a ReportDocument object 
                        crSubreportDocument = crSubReportObject.OpenSubreport(crSubReportObject.SubreportName)

                        ' The variables used for the main report are reused here; the main
                        ' report's tables were already handled above.
                        CrDatabase = crSubreportDocument.Database
                        reportTabs = CrDatabase.Tables
                        For Each theTable In reportTabs
                            crTableLogOnInfo = theTable.LogOnInfo
                            crTableLogOnInfo.ConnectionInfo = crConnectioninfo
                            theTable.ApplyLogOnInfo(crTableLogOnInfo)

                            theTable.Location = Database & ".dbo." & theTable.Name

                        Next
                    End If
                Next
            Next


            '************************
            'Selection Functions
            '************************
            CodeLocation = "Selection Functions"

            CodeLocation = "Opening connection to database - report selection"
            ' command2 still carries the @ReportName parameter added earlier. Changing only
            ' CommandText reuses that binding for the BOM50705 query.
            conn2.Open()
            SelectString = "SELECT ParameterName,DataType FROM BOM50705 WHERE RPRTNAME = @ReportName"
            command2.CommandText = SelectString
            command2.Connection = conn2
            r = command2.ExecuteReader()

            CodeLocation = "Adding parameters to report"
            Dim r1 As SqlClient.SqlDataReader
            Dim QueryString As String
            Dim ourConnection As SqlClient.SqlConnection
            Dim ourCommand As SqlClient.SqlCommand
            Dim ValueFound As Boolean
            Dim ValueString As String
            Dim ParmName As String
            ' This local Count hides the class field of the same name inside Start_Load.
            Dim Count As Integer

            Dim myRange As CrystalDecisions.Shared.ParameterRangeValue
            myRange = New CrystalDecisions.Shared.ParameterRangeValue

            Dim myParamFields As ParameterFieldDefinitions
            Dim myParamField As ParameterFieldDefinition
            Dim myCurrentValues As CrystalDecisions.Shared.ParameterValues = New CrystalDecisions.Shared.ParameterValues

            ' Each BOM50705 row names a parameter and its data type. Rows are used only when the
            ' report defines a parameter whose name equals the trimmed ParameterName.
            While r.Read()
                ValueFound = False
                myParamFields = report.DataDefinition.ParameterFields
                For Count = 0 To myParamFields.Count - 1
                    If myParamFields(Count).Name = Trim(r.GetString(0)) Then
                        ValueFound = True
                    End If
                Next Count
                If ValueFound = True Then
                    ' A separate connection is opened because r still holds conn2 with an open
                    ' reader, and a second command cannot run on that connection while the reader
                    ' is open.
                    QueryString = "SELECT ParameterName,From_Param,To_Param FROM BOM50706 WHERE HMS_Report_Option = @ReportOption AND  RPRTNAME = @ReportName AND ParameterName = @ParameterName"
                    ourConnection = New SqlClient.SqlConnection(myConnectionString)
                    ourConnection.Open()
                    ourCommand = New SqlClient.SqlCommand(QueryString, ourConnection)
                    ourCommand.Parameters.AddWithValue("@ReportOption", ReportOption)
                    ourCommand.Parameters.AddWithValue("@ReportName", ReportName)
                    ourCommand.Parameters.AddWithValue("@ParameterName", Trim(r.GetString(0)))
                    r1 = ourCommand.ExecuteReader
                    ' Each BOM50706 row adds one inclusive range From_Param..To_Param to the
                    ' parameter. When there are no rows, a fixed value is used for both ends
                    ' instead.
                    If r1.HasRows = True Then
                        Do While r1.Read

                            myParamFields = report.DataDefinition.ParameterFields
                            CodeLocation = "Setting range parameter start and end values"
                            myParamField = myParamFields(Trim(r.GetString(0)))
                            With myRange
                                .StartValue = Trim(r1.GetString(1))
                                .EndValue = Trim(r1.GetString(2))
                                .LowerBoundType = RangeBoundType.BoundInclusive
                                .UpperBoundType = RangeBoundType.BoundInclusive
                            End With

                            ' The range is added to the values the parameter already holds and
                            ' then applied, so two BOM50706 rows give that parameter two ranges.
                            myCurrentValues = myParamField.CurrentValues
                            myCurrentValues.Add(myRange)
                            myParamField.ApplyCurrentValues(myCurrentValues)

                        Loop
                    Else


                        If Trim(r.GetString(1)) = "Date" Then
                            ' A parameter of type "Date" gets this date literal's text in the
                            ' current culture's format. Every other type gets the fixed string
                            ' below.
                            ValueString = #5/22/1900#.ToString
                        Else
                            ValueString = "ALL_123"
                        End If

                        myParamFields = report.DataDefinition.ParameterFields
                        CodeLocation = "Setting range parameter start and end values"
                        myParamField = myParamFields(Trim(r.GetString(0)))
                        With myRange
                            .StartValue = ValueString
                            .EndValue = ValueString
                            .LowerBoundType = RangeBoundType.BoundInclusive
                            .UpperBoundType = RangeBoundType.BoundInclusive
                        End With

                        myCurrentValues = myParamField.CurrentValues
                        myCurrentValues.Add(myRange)
                        myParamField.ApplyCurrentValues(myCurrentValues)

                    End If
                    ' Closed only on the ValueFound path, because only that path opens
                    ' ourConnection.
                    ourConnection.Close()
                End If
                ' Checks for Nothing because r1 is assigned only when a matching report parameter
                ' was found.
                If r1 IsNot Nothing Then r1.Close()
            End While
            r.Close()
            ' Closing conn2 also releases the BOM50705 reader, which was closed just before.
            conn2.Close()


            CodeLocation = "Company/Option/UserID process"

            'Get the company, option, and userid parameters
            Dim myParamValue As CrystalDecisions.Shared.ParameterDiscreteValue = New CrystalDecisions.Shared.ParameterDiscreteValue


            ' Each of the three named parameters that the report defines gets one discrete value:
            ' company from argument 3, user from argument 2 and option from argument 6. Names the
            ' report lacks are skipped.
            myParamFields = report.DataDefinition.ParameterFields
            For Count = 0 To myParamFields.Count - 1
                If myParamFields(Count).Name = "CompanyName" Or myParamFields(Count).Name = "UserID" Or myParamFields(Count).Name = "OptionID" Then
                    Select Case myParamFields(Count).Name
                        Case "CompanyName"
                            myParamValue.Value = CompName
                            myParamField = myParamFields("CompanyName")
                        Case "UserID"
                            myParamValue.Value = UserID
                            myParamField = myParamFields("UserID")
                        Case "OptionID"
                            myParamValue.Value = ReportOption
                            myParamField = myParamFields("OptionID")
                    End Select
                    myCurrentValues = myParamField.CurrentValues
                    myCurrentValues.Add(myParamValue)
                    myParamField.ApplyCurrentValues(myCurrentValues)
                End If
            Next Count

            CodeLocation = "Opening the report"
            'and open report in viewer.
            CrystalReportViewer1.ReportSource = report
            CrystalReportViewer1.Visible = True
            CrystalReportViewer1.Zoom(ReportZoom)


        Catch objException As Exception
            ' The exception text is followed by the CodeLocation label, which tells which load
            ' step failed.
            MsgBox(objException.Message & " - " & CodeLocation)
        End Try
    End Sub


    ''' <summary>
    ''' Sets the report's "UserID" parameter to argument 2 through SetReportOption. If an exception
    ''' occurs, it shows a message and returns Nothing, because its result is assigned only after
    ''' the call succeeds.
    ''' </summary>
    Function ReportUserID(ByVal report As CrystalDecisions.CrystalReports.Engine.ReportDocument) _
 As CrystalDecisions.CrystalReports.Engine.ReportDocument
        CodeLocation = "Getting the userID parameter definition"
        Try
            report = SetReportOption(report, "UserID", UserID)
            ReportUserID = report
        Catch objException As Exception
            MsgBox(objException.Message & " - " & CodeLocation)
        End Try


    End Function

    ''' <summary>
    ''' Adds ParamValue as a discrete value to the parameter whose name matches exactly. If the
    ''' report has no such parameter, the loop changes nothing. The same ReportDocument object is
    ''' returned, changed in place.
    ''' </summary>
    Function SetReportOption(ByVal report As CrystalDecisions.CrystalReports.Engine.ReportDocument, ByVal ParamName As String, ByVal ParamValue As String) As CrystalDecisions.CrystalReports.Engine.ReportDocument
        Dim myParamFields As CrystalDecisions.CrystalReports.Engine.ParameterFieldDefinitions
        Dim myParamField As CrystalDecisions.CrystalReports.Engine.ParameterFieldDefinition
        Dim myCurrentValues As CrystalDecisions.Shared.ParameterValues = New CrystalDecisions.Shared.ParameterValues
        Dim Count As Integer
        Dim myParamValue As CrystalDecisions.Shared.ParameterDiscreteValue = New CrystalDecisions.Shared.ParameterDiscreteValue

        myParamValue.Value = ParamValue

        myParamFields = report.DataDefinition.ParameterFields


        For Count = 0 To myParamFields.Count - 1
            If myParamFields(Count).Name = ParamName Then
                myParamField = myParamFields(ParamName)
                myCurrentValues = myParamField.CurrentValues
                myCurrentValues.Add(myParamValue)
                myParamField.ApplyCurrentValues(myCurrentValues)
            End If
        Next Count
        Return report

    End Function
    ''' <summary>
    ''' Sets "OptionID" to argument 6 through SetReportOption. On an exception it shows a message
    ''' and returns Nothing.
    ''' </summary>
    Function ReportOptionID(ByVal report As CrystalDecisions.CrystalReports.Engine.ReportDocument) As CrystalDecisions.CrystalReports.Engine.ReportDocument

        CodeLocation = "Setting Report Option ID discrete value"

        Try
            report = SetReportOption(report, "OptionID", ReportOption)
            ReportOptionID = report
        Catch objException As Exception
            MsgBox(objException.Message & " - " & CodeLocation)
        End Try


    End Function

    ''' <summary>
    ''' Sets "CompanyName" to argument 3 through SetReportOption. On an exception it shows a message
    ''' and returns Nothing.
    ''' </summary>
    Function ReportCompany(ByVal report As CrystalDecisions.CrystalReports.Engine.ReportDocument) As CrystalDecisions.CrystalReports.Engine.ReportDocument
        CodeLocation = "Setting report company discrete value"

        Try
            report = SetReportOption(report, "CompanyName", CompName)
            ReportCompany = report
        Catch objException As Exception
            MsgBox(objException.Message & " - " & CodeLocation)
        End Try

    End Function

    ''' <summary>
    ''' This adds one range with both ends inclusive. An unknown parameter name throws inside the
    ''' Try, so the message includes ParName, and the function returns the report unchanged.
    ''' </summary>
    Function AddParameterToReport(ByVal report As CrystalDecisions.CrystalReports.Engine.ReportDocument, ByVal ParName As String, ByVal FromValue As String, ByVal ToValue As String) As CrystalDecisions.CrystalReports.Engine.ReportDocument
        Dim myRange As CrystalDecisions.Shared.ParameterRangeValue = New CrystalDecisions.Shared.ParameterRangeValue

        Dim myParamFields As ParameterFieldDefinitions
        Dim myParamField As ParameterFieldDefinition
        Dim myCurrentValues As CrystalDecisions.Shared.ParameterValues = New CrystalDecisions.Shared.ParameterValues

        AddParameterToReport = report
        ' This lookup sits outside the Try, so an exception reading the parameter collection goes
        ' to the caller.
        myParamFields = report.DataDefinition.ParameterFields
        Try
            CodeLocation = "Setting range parameter start and end values"
            myParamField = myParamFields(ParName)
            With myRange
                .StartValue = FromValue
                .EndValue = ToValue
                .LowerBoundType = RangeBoundType.BoundInclusive
                .UpperBoundType = RangeBoundType.BoundInclusive
            End With

            myCurrentValues = myParamField.CurrentValues
            myCurrentValues.Add(myRange)
            myParamField.ApplyCurrentValues(myCurrentValues)


        Catch objException As Exception
            MsgBox(objException.Message & " - " & ParName & " - " & CodeLocation)
        End Try
    End Function
    ''' <summary>
    ''' Repeats Load's parameter-range step for a given report, but without first checking that the
    ''' report defines each parameter. An unknown name is reported by AddParameterToReport's own
    ''' message box, and the loop goes on.
    ''' </summary>
    Function ReportSelection(ByVal report As CrystalDecisions.CrystalReports.Engine.ReportDocument) As CrystalDecisions.CrystalReports.Engine.ReportDocument
        Try
            Dim r1 As SqlClient.SqlDataReader
            Dim ValueString As String
            Dim mySelectQuery As String


            Dim myConnection As New System.Data.SqlClient.SqlConnection(myConnectionString)
            ' Assigned early so that the report, and not Nothing, is returned if a later step
            ' throws.
            ReportSelection = report

            CodeLocation = "Opening connection to database - report selection"
            myConnection.Open()

            mySelectQuery = "SELECT ParameterName,DataType FROM BOM50705 WHERE RPRTNAME = @ReportName"
            Dim mySelectCommand As New SqlClient.SqlCommand(mySelectQuery, myConnection)
            mySelectCommand.Parameters.AddWithValue("@ReportName", ReportName)
            Dim r As SqlClient.SqlDataReader = mySelectCommand.ExecuteReader()

            CodeLocation = "Adding parameters to report"
            ' One BOM50705 row per parameter. A new connection is opened for each row because r
            ' keeps myConnection busy with an open reader.
            While r.Read
                'This will start select statements

                Dim QueryString As String
                Dim ourConnection As SqlClient.SqlConnection
                Dim ourCommand As SqlClient.SqlCommand
                QueryString = "SELECT ParameterName,From_Param,To_Param FROM BOM50706 WHERE HMS_Report_Option = @ReportOption AND  RPRTNAME = @ReportName AND ParameterName = @ParameterName"
                ourConnection = New SqlClient.SqlConnection(myConnectionString)
                ourConnection.Open()
                ourCommand = New SqlClient.SqlCommand(QueryString, ourConnection)
                ourCommand.Parameters.AddWithValue("@ReportOption", ReportOption)
                ourCommand.Parameters.AddWithValue("@ReportName", ReportName)
                ourCommand.Parameters.AddWithValue("@ParameterName", Trim(r.GetString(0)))
                r1 = ourCommand.ExecuteReader
                ' Rows give one inclusive range each. With no rows, the parameter gets the fixed
                ' date-literal text or "ALL_123" as both ends, chosen by DataType.
                If r1.HasRows = True Then
                    While (r1.Read = True)

                        report = AddParameterToReport(report, Trim(r.GetString(0)), Trim(r1.GetString(1)), Trim(r1.GetString(2)))
                    End While
                Else
                    'This should fix the parameters that have nothing in the range
                    If Trim(r.GetString(1)) = "Date" Then
                        ValueString = #5/22/1900#.ToString
                    Else
                        ValueString = "ALL_123"
                    End If
                    report = AddParameterToReport(report, Trim(r.GetString(0)), ValueString, ValueString)

                End If
                ' Both are closed on every pass, since this loop opens a new connection and reader
                ' each time.
                r1.Close()
                ourConnection.Close()

            End While
            r.Close()
            myConnection.Close()

            ReportSelection = report
        Catch objException As Exception
            MsgBox(objException.Message & " - " & CodeLocation)
        End Try
    End Function

    ''' <summary>
    ''' Repeats Load's logon step for a given report: the main report's tables and then the tables
    ''' of subreports placed directly in its sections. The function's result is assigned only at the
    ''' end, so an exception returns Nothing.
    ''' </summary>
    Function ReportSecurity(ByVal report As CrystalDecisions.CrystalReports.Engine.ReportDocument) As CrystalDecisions.CrystalReports.Engine.ReportDocument

        Try

            Dim reportTabs As Tables
            Dim theTable As Table
            Dim crTableLogOnInfo As TableLogOnInfo
            Dim CrDatabase As CrystalDecisions.CrystalReports.Engine.Database = report.Database
            Dim crSections As Sections
            Dim crSection As Section
            Dim crReportObjects As ReportObjects
            Dim crReportObject As ReportObject
            Dim crSubReportObject As SubreportObject
            Dim crSubreportDocument As New ReportDocument

            reportTabs = CrDatabase.Tables

            CodeLocation = "Looping through tables in report, assigning logon info"
            For Each theTable In reportTabs

                crTableLogOnInfo = theTable.LogOnInfo
                crTableLogOnInfo.ConnectionInfo = crConnectioninfo
                theTable.ApplyLogOnInfo(crTableLogOnInfo)

                ' Qualifies the table with the database name from argument 5, so the report reads
                ' from that database, not the one stored in the file.
                theTable.Location = Database & ".dbo." & theTable.Name

            Next

            ' Get the collection of sections in the report 
            ' Each section contains a collection of report objects.
            crSections = report.ReportDefinition.Sections

            ' Loop through each section and look for a subreport in the 
            ' reportobjects collection. 
            CodeLocation = "Looping through each section/subreports, setting security info"
            For Each crSection In crSections
                crReportObjects = crSection.ReportObjects

                For Each crReportObject In crReportObjects
                    If crReportObject.Kind = ReportObjectKind.SubreportObject Then
                        crSubReportObject = CType(crReportObject, SubreportObject)

                        ' You must use the OpenSubreport method to get 
                        ' a handle on the subreport as a ReportDocument object 
                        crSubreportDocument = crSubReportObject.OpenSubreport(crSubReportObject.SubreportName)

                        CrDatabase = crSubreportDocument.Database
                        reportTabs = CrDatabase.Tables
                        For Each theTable In reportTabs
                            crTableLogOnInfo = theTable.LogOnInfo
                            crTableLogOnInfo.ConnectionInfo = crConnectioninfo
                            theTable.ApplyLogOnInfo(crTableLogOnInfo)

                            theTable.Location = Database & ".dbo." & theTable.Name

                        Next
                    End If
                Next
            Next
            ReportSecurity = report
        Catch objException As Exception
            MsgBox(objException.Message & " - " & CodeLocation)
        End Try

    End Function


    ''' <summary>
    ''' Returns the command-line text split on "[". Empty text, text with no "[", or text containing
    ''' "=", ";", "union" or "'" each shows a message and then ends the whole process with End.
    ''' </summary>
    Function GetCmdLineArgs() As String()
        Const cmdSeperator As String = "["

        Try
            CodeLocation = "In GetcmdLineArgs"
            'Check to be sure that we HAVE a command line first
            If (Microsoft.VisualBasic.Command()) = "" Then
                'If NOT, give error message
                CodeLocation = "In blank test"
                MsgBox("No Parameters specified,  Exiting")
                End
            End If


            CodeLocation = "Before [ check"
            'Check to be sure that we HAVE [ seperators
            If (Microsoft.VisualBasic.Command().IndexOf(cmdSeperator)) = -1 Then
                'If NOT, give error message
                CodeLocation = "In [ check"
                MsgBox("Incorrect command line seperator")
                End
            End If

            CodeLocation = "Before embed string check"
            'Check for invalid characters
            If (((Microsoft.VisualBasic.Command.IndexOf("=") <> -1)) _
            Or (Microsoft.VisualBasic.Command.IndexOf(";") <> -1) _
            Or (Microsoft.VisualBasic.Command.IndexOf("union") <> -1) _
            Or (Microsoft.VisualBasic.Command.IndexOf("'") <> -1)) Then

                'Somebody is trying to embed invalid arguments into the connection string
                'Post error and exit
                CodeLocation = "In embed strings check"
                MsgBox("You cannot embed strings into the parameters - Exiting")
                End
            End If

            ' The pieces are not trimmed. "a.rpt[srv[u" gives "a.rpt", "srv" and "u", and two "["
            ' in a row give an empty piece.
            Return Microsoft.VisualBasic.Command().Split(cmdSeperator.ToCharArray())
        Catch ex As Exception

            ' After both message boxes, the function reaches Exit Function with no value assigned
            ' and returns Nothing.
            MsgBox(String.Format("An error occurred getting command line args: '{0}'", ex.Message))
            MsgBox(ex.Message)

        End Try

        Exit Function
    End Function
    Private Sub Form_Unload(ByVal Cancel As Integer, ByVal report As Object)

        report = Nothing
    End Sub

    ''' <summary>
    ''' Copies the command-line values and the executable version into a new info form shown
    ''' modally.
    ''' </summary>
    Private Sub Button2_Click(sender As System.Object, e As System.EventArgs) Handles Button2.Click
        'Build Information button.  This lets the Go Admin know the command line parameters of the passed records.  

        Dim infoForm = New frmInfo()
        infoForm.txtUserName.Text = UserID
        infoForm.txtDSN.Text = DataSourceName
        infoForm.txtReportOption.Text = ReportOption
        infoForm.txtDatabase.Text = Database
        infoForm.txtReportName.Text = ReportName
        infoForm.txtReportLocation.Text = ReportLocation
        infoForm.txtCompanyName.Text = CompName

        '------------------------------------
        Dim oVersionInfo As System.Diagnostics.FileVersionInfo
        oVersionInfo = System.Diagnostics.FileVersionInfo.GetVersionInfo(Application.ExecutablePath)
        infoForm.txtRptViewVersion.Text = "Version " & oVersionInfo.FileMajorPart.ToString & "." & oVersionInfo.FileMinorPart.ToString & "." & oVersionInfo.FileBuildPart.ToString
        '-------------------------------------

        infoForm.ShowDialog(Me)
        ' A form shown with ShowDialog is not disposed when it closes, so it is disposed here.
        infoForm.Dispose()
    End Sub

    Private Sub btnShowToolbar_Click(sender As System.Object, e As System.EventArgs) Handles btnShowToolbar.Click
        ' Each click opens another modeless toolbox instance.
        Dim toolbox = New frmToolbox()

        toolbox.Show()
    End Sub

    Private Sub CrystalReportViewer1_Load(sender As System.Object, e As System.EventArgs) Handles CrystalReportViewer1.Load

    End Sub
    ''' <summary>
    ''' Six raised panels show the DSN, database, user, report option, report name and load time.
    ''' With Spring autosize, the panels share the bar's width.
    ''' </summary>
    Private Sub CreateStatusBar()
        StatusPanelDsn.BorderStyle = StatusBarPanelBorderStyle.Raised
        StatusPanelDsn.Text = "     " & DataSourceName
        StatusPanelDsn.AutoSize = StatusBarPanelAutoSize.Spring
        mainStatusBar.Panels.Add(StatusPanelDsn)

        StatusPanelDatabase.BorderStyle = StatusBarPanelBorderStyle.Raised
        StatusPanelDatabase.Text = Database
        StatusPanelDatabase.AutoSize = StatusBarPanelAutoSize.Spring
        mainStatusBar.Panels.Add(StatusPanelDatabase)

        StatusPanelUser.BorderStyle = StatusBarPanelBorderStyle.Raised
        StatusPanelUser.Text = UserID
        StatusPanelUser.AutoSize = StatusBarPanelAutoSize.Spring
        mainStatusBar.Panels.Add(StatusPanelUser)

        StatusPanelReport.BorderStyle = StatusBarPanelBorderStyle.Raised
        StatusPanelReport.Text = "Report Option:" & ReportOption
        StatusPanelReport.AutoSize = StatusBarPanelAutoSize.Spring
        mainStatusBar.Panels.Add(StatusPanelReport)

        StatusPanelReportName.BorderStyle = StatusBarPanelBorderStyle.Raised
        StatusPanelReportName.Text = ReportName
        StatusPanelReportName.AutoSize = StatusBarPanelAutoSize.Spring
        mainStatusBar.Panels.Add(StatusPanelReportName)

        StatusPanelDate.BorderStyle = StatusBarPanelBorderStyle.Raised
        ' This panel shows the load time on a 12-hour clock with no AM or PM marker.
        StatusPanelDate.Text = DateTime.Now.ToString("MMM-dd-yyyy hh:mm")
        StatusPanelDate.AutoSize = StatusBarPanelAutoSize.Spring
        mainStatusBar.Panels.Add(StatusPanelDate)

        'status bar should be below the Crystal Report Viewer, not covering it.
        mainStatusBar.ShowPanels = True

        ' The status bar is added to the form's Controls after the designer's controls; a
        ' StatusBar docks to the bottom by default.
        Me.Controls.Add(Me.mainStatusBar)
    End Sub

End Class
