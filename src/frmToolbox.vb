' Button1 fills TreeView1 with one top-level node per distinct category in BOM50703, and under
' each a child node per report name in that category. Selecting a child node reads that report's
' row for zoom, orientation and group-tree settings, loads its .rpt file, and shows it in Form1's
' CrystalReportViewer1. Every connection string is built from Form1's getters. ReportInformation
' splits the comma-separated command line into seven positional fields when it is constructed.
Imports System
Imports System.Data
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Windows.Forms
Imports CrystalDecisions.Shared
Public Class frmToolbox
    Dim myConnectionString As String
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Integrated Security=false means the SQL login from Form1 is used, with a 30-second
        ' connect timeout.
        myConnectionString = "Database=" & Form1.GetDatabase() & ";Data Source=" & Form1.GetDataSourceName
        myConnectionString = myConnectionString & ";User ID=" & Form1.GetUserID & "; Password=" & Form1.GetPassword
        myConnectionString = myConnectionString & ";Integrated Security=false;Persist Security Info = no"
        myConnectionString = myConnectionString & ";Connect Timeout=30"

        Dim userconn As New SqlConnection(myConnectionString)
        Dim sqlcmd As SqlCommand
        Dim sqlStr As String
        Dim dr As SqlDataReader
        Dim tnCategory As TreeNode

        ' Clearing first keeps repeated clicks from duplicating the categories.
        TreeView1.Nodes.Clear()
        userconn.Open()
        sqlStr = "Select DISTINCT Category from BOM50703"
        sqlcmd = New SqlCommand(sqlStr, userconn)
        dr = sqlcmd.ExecuteReader()

        Do While dr.Read() = True
            TreeView1.Nodes.Add(dr.GetValue(0).ToString)
        Loop
        ' The reader and connection are closed before the per-category queries, and each category
        ' then reopens the same connection for its own query.
        dr.Close()
        userconn.Close()

        For Each tnCategory In Me.TreeView1.Nodes
            userconn.Open()
            sqlStr = "Select RPRTNAME from BOM50703 where category = @category"
            sqlcmd = New SqlCommand(sqlStr, userconn)
            ' The category is matched on the node's trimmed text.
            sqlcmd.Parameters.AddWithValue("@category", tnCategory.Text.Trim)
            dr = sqlcmd.ExecuteReader()

            Do While dr.Read() = True
                tnCategory.Nodes.Add(dr.GetValue(0).ToString)
            Loop
            dr.Close()
            userconn.Close()
        Next

    End Sub

    Private Sub TreeView1_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeView1.AfterSelect
        Dim viewmode As Integer
        Dim myReportDocument As New ReportDocument

        ' A category node names no report (the tree selects its first node when it gets focus).
        If e.Node.Parent Is Nothing Then Exit Sub
        ' The picked report is in the folder of the report named on the command line, its spaces
        ' written as underscores: "Work Order Summary" is Work_Order_Summary.rpt.
        Dim ReportName As String = e.Node.Text
        Dim ReportLocation As String = System.IO.Path.Combine(System.IO.Path.GetDirectoryName(Form1.GetReportLocation), ReportName.Replace(" ", "_") & ".rpt")

        Me.Text = "Summit Report Viewer - v " & System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.Major & "." & System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.Minor


        ' This string has no Connect Timeout, so the SqlClient default applies here.
        myConnectionString = "Database=" & Form1.GetDatabase & ";"
        myConnectionString = myConnectionString & "Data Source=" & Form1.GetDataSourceName & ";"
        myConnectionString = myConnectionString & "User ID = " & Form1.GetUserID & ";"
        myConnectionString = myConnectionString & "Password=" & Form1.GetPassword & ";"
        myConnectionString = myConnectionString & "Integrated Security=false;Persist Security Info = no"

        Dim UserConn As New SqlConnection(myConnectionString)
        Dim SqlCmd As SqlCommand
        Dim sqlStr As String
        Dim dr As SqlDataReader

        UserConn.Open()
        ' The casts let GetSqlInt32 read each column, and the order is fixed: 0 is the zoom, 1 the
        ' orientation, 2 the group-tree flag.
        sqlStr = "SELECT cast(ViewMode as int),cast(viewtype as int),cast(showgroupby as int) FROM BOM50703 where RPRTNAME = @reportName"
        SqlCmd = New SqlCommand(sqlStr, UserConn)
        SqlCmd.Parameters.AddWithValue("@reportName", ReportName)
        dr = SqlCmd.ExecuteReader()
        ' With no row, nothing is loaded and the viewer keeps whatever report it already shows.
        If dr.Read() = False Then
            UserConn.Close()
            MsgBox("Check to see that '" & ReportName & "' exists in the BOM50703 table.")
            Exit Sub
        End If
        ' The text of column 2 is converted to Boolean, so "1" shows the group tree and "0" hides
        ' it.
        Form1.CrystalReportViewer1.DisplayGroupTree = dr.GetValue(2).ToString

        myReportDocument.Load(ReportLocation)
        ' The integer's text converts to Boolean, so 0 gives portrait and any nonzero value, such
        ' as 1, gives landscape.
        If dr.GetSqlInt32(1).ToString Then
            myReportDocument.PrintOptions.PaperOrientation = PaperOrientation.Landscape
        Else
            myReportDocument.PrintOptions.PaperOrientation = PaperOrientation.Portrait
        End If
        viewmode = dr.GetSqlInt32(0).ToString
        dr.Close()
        UserConn.Close()

        ' The same logon and database as the viewer's report, on every table and subreport table.
        myReportDocument = Form1.ReportSecurity(myReportDocument)

        ' The viewer is made visible only once a report has been assigned.
        Form1.CrystalReportViewer1.ReportSource = myReportDocument
        Form1.CrystalReportViewer1.Visible = True

        Form1.CrystalReportViewer1.Zoom(viewmode)
    End Sub
End Class

''' <summary>
''' Each field initializer calls GetCmdLineArgs again, so the command line is checked and split once
''' per field. A line with fewer than seven comma-separated values fails here with an index error.
''' </summary>
Public Class ReportInformation
#Region " Attributes "
    Public ReportLocation As String = GetCmdLineArgs(0)
    Public DataSourceName As String = GetCmdLineArgs(1)
    Public UserName As String = GetCmdLineArgs(2)
    Public Password As String = GetCmdLineArgs(3)
    Public Database As String = GetCmdLineArgs(4)
    Public ReportOption As String = GetCmdLineArgs(5)
    Public ReportName As String = GetCmdLineArgs(6)
#End Region

#Region " Public Methods "
    ''' <summary>
    ''' The program ends if the command line is empty or contains "=", ";", a single quote, or the
    ''' lowercase word union.
    ''' </summary>
    Public Function GetCmdLineArgs() As String()
        Dim delim As String = ","

        '1st check
        If (Microsoft.VisualBasic.Command() = "") Then
            MsgBox("No Parameters specified,  Exiting")
            End
        End If


        '2nd check
        If (Microsoft.VisualBasic.Command.IndexOf("=") <> -1) Or (Microsoft.VisualBasic.Command.IndexOf(";") <> -1) Or (Microsoft.VisualBasic.Command.IndexOf("union") <> -1) Or (Microsoft.VisualBasic.Command.IndexOf("'") <> -1) Then
            MsgBox("You cannot embed strings into the parameters - Exiting")
            End
        End If

        Try
            Dim args As String = Microsoft.VisualBasic.Command()
            ' For example, "path.rpt,server,user,secret,db,1,Work Order Summary" splits into seven
            ' items. Because there is no quoting, no value can contain a comma.
            Dim strArr() As String = args.Split(delim.ToCharArray()) 'Split Command Line Args using "," as delim

            Return strArr
        Catch ex As Exception
            ' After both messages the function returns Nothing.
            MsgBox(String.Format("An error occurred: '{0}'", ex.Message))
            MsgBox(ex.Message)
        End Try
    End Function
#End Region

End Class
