' The viewer's tests. This program is started with a command line in the viewer's format (see README),
' which the viewer's code reads as its own; Main starts the SQL Server stand-in for it, runs each test
' here on the UI thread, and prints "N passed, N failed".
Imports CrystalDecisions.CrystalReports.Engine

Module ViewerTests
    ReadOnly Args As String() = Microsoft.VisualBasic.Command().Split("["c)
    ReadOnly ReportFolder As String = IO.Path.GetDirectoryName(Args(0))
    ReadOnly Messages As New List(Of String)
    Dim Server As Process

    Function Main() As Integer
        Dim tests As Action() = {AddressOf OpensReportFromCommandLine, AddressOf InfoButtonShowsCommandLine,
            AddressOf SetupFunctionsSetUpSecondReport, AddressOf ViewSettingsComeFromBOM50703,
            AddressOf MissingReportFileStopsBeforeQueries, AddressOf WrongPasswordShowsNoReport,
            AddressOf ToolboxListsReports, AddressOf ToolboxOpensPickedReport}
        Dim passed = 0, failed = 0
        StartServer(Args(4))
        For Each test In tests
            Try
                test()
                passed += 1
                Console.WriteLine("passed: " & test.Method.Name)
            Catch ex As Exception
                failed += 1
                Console.WriteLine("FAILED: " & test.Method.Name & ": " & ex.Message)
            End Try
        Next
        Server.Kill()
        Console.WriteLine(passed & " passed, " & failed & " failed")
        Return If(failed = 0, 0, 1)
    End Function

    ''' <summary>Starts the stand-in with the schema and the example on a new SQLite file, with the given password.</summary>
    Sub StartServer(ByVal password As String)
        If Server IsNot Nothing Then Server.Kill() : Server.WaitForExit()
        SqlClient.SqlConnection.ClearAllPools()
        Dim database = IO.Path.Combine(ReportFolder, "test.db")
        IO.File.Delete(database)
        Server = Process.Start(New ProcessStartInfo("dotnet", String.Join(" ", "stubs/SqlServer/bin/Debug/net10.0/SqlServer.dll",
            Args(1).Split(","c)(1), Args(5), database, Args(2), password, "src/ReportTables.sql example/example.sql")) With {.UseShellExecute = False, .RedirectStandardOutput = True})
        Server.StandardOutput.ReadLine()
    End Sub

    Sub Execute(ByVal sql As String)
        Using connection As New SqlClient.SqlConnection("Data Source=" & Args(1) & ";Database=" & Args(5) & ";User ID=" & Args(2) & ";Password=" & Args(4))
            connection.Open()
            Call New SqlClient.SqlCommand(sql, connection).ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' Starts the viewer as the program does, runs act once it has loaded, then closes it. Every message
    ''' box is closed and its text kept in Messages; every other dialog is handed to dialog, then closed.
    ''' After a minute everything is closed, so no test can hang.
    ''' </summary>
    Sub RunViewer(ByVal act As Action(Of HZCrystalViewer), Optional ByVal dialog As Action(Of Form) = Nothing)
        Messages.Clear()
        Dim failure As Exception = Nothing
        Dim viewer = Global.ReportViewer.My.MyProject.Forms.HZCrystalViewer
        Dim deadline = DateTime.Now.AddMinutes(1)
        Dim closer As New Timer With {.Interval = 100}
        AddHandler closer.Tick,
            Sub()
                For Each form In Application.OpenForms.Cast(Of Form)().ToArray()
                    If form.GetType().Name = "MessageBoxForm" Then
                        Messages.Add(CStr(form.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(form)))
                        form.Close()
                    ElseIf form.Modal Or DateTime.Now > deadline Then
                        Try
                            If dialog IsNot Nothing Then dialog(form)
                        Catch ex As Exception
                            failure = ex
                        End Try
                        form.Close()
                    End If
                Next
            End Sub
        AddHandler viewer.Load,
            Sub()
                Dim driver As New Timer With {.Interval = 100}
                AddHandler driver.Tick,
                    Sub()
                        driver.Stop()
                        Try
                            act(viewer)
                        Catch ex As Exception
                            failure = ex
                        End Try
                        viewer.Close()
                    End Sub
                driver.Start()
            End Sub
        closer.Start()
        HZCrystalViewer.Main()
        closer.Stop()
        If failure IsNot Nothing Then Throw failure
        If DateTime.Now > deadline Then Throw New TimeoutException("The viewer was still open after a minute.")
    End Sub

    Sub Check(ByVal condition As Boolean, ByVal what As String)
        If Not condition Then Throw New Exception(what)
    End Sub

    Function Shown(ByVal viewer As HZCrystalViewer) As String
        Return viewer.CrystalReportViewer1.Controls(0).Text
    End Function

    Function Lines(ByVal text As String) As String()
        Return text.Split({vbLf, vbCr}, StringSplitOptions.RemoveEmptyEntries)
    End Function

    ' Job 1: the report named on the command line is opened with its settings, logons and parameters.
    Sub OpensReportFromCommandLine()
        Dim text = "", status = ""
        RunViewer(Sub(viewer)
                      text = Shown(viewer)
                      status = String.Join("|", viewer.Controls.OfType(Of StatusBar)().Single().Panels.Cast(Of StatusBarPanel)().Select(Function(p) p.Text.Trim()).Take(5))
                  End Sub)
        Dim logOn = " (server " & Args(1) & ", database ReportDb, user " & Args(2) & ")"
        Dim expected = {"Report file: " & Args(0), "Paper orientation: Landscape", "Zoom: 100", "Group tree: shown",
            "Table Orders: ReportDb.dbo.Orders" & logOn, "Subreport Order Lines, Table OrderLines: ReportDb.dbo.OrderLines" & logOn,
            "Parameter Region: from East to West", "Parameter Period: from 2026-01 to 2026-03; from 2026-07 to 2026-09",
            "Parameter Salesperson: from ALL_123 to ALL_123", "Parameter StartDate: from " & #5/22/1900#.ToString & " to " & #5/22/1900#.ToString,
            "Parameter CompanyName: " & Args(3), "Parameter UserID: " & Args(2), "Parameter OptionID: " & Args(6)}
        Check(Lines(text).SequenceEqual(expected), "The viewer shows:" & vbLf & text)
        Check(status = String.Join("|", Args(1), Args(5), Args(2), "Report Option:" & Args(6), Args(7)), "The status bar shows " & status)
        Check(Messages.Count = 0, "Messages: " & String.Join(" / ", Messages))
    End Sub

    ' Job 2: the info button shows the command-line values and the version.
    Sub InfoButtonShowsCommandLine()
        Dim values As String() = Nothing
        RunViewer(Sub(viewer) viewer.Button2.PerformClick(),
                  Sub(form)
                      Dim info = CType(form, frmInfo)
                      values = {info.txtReportLocation.Text, info.txtDSN.Text, info.txtUserName.Text, info.txtCompanyName.Text,
                          info.txtDatabase.Text, info.txtReportOption.Text, info.txtReportName.Text, info.txtRptViewVersion.Text}
                  End Sub)
        Dim version = FileVersionInfo.GetVersionInfo(Application.ExecutablePath)
        Check(values IsNot Nothing AndAlso values.SequenceEqual(Args.Where(Function(a, i) i <> 4).Concat({"Version " & version.FileMajorPart & "." & version.FileMinorPart & "." & version.FileBuildPart})),
              "The info dialog shows " & If(values Is Nothing, "nothing", String.Join("|", values)))
    End Sub

    ' Job 3: the setup functions give a second report the same tables and parameters as the first; the
    ' parameter that the report lacks (Territory) gives one message, and the rest is still set.
    Sub SetupFunctionsSetUpSecondReport()
        Dim first = "", second = ""
        RunViewer(Sub(viewer)
                      first = Shown(viewer)
                      Dim report As New ReportDocument
                      report.Load(Args(0))
                      report = viewer.ReportCompany(viewer.ReportOptionID(viewer.ReportUserID(viewer.ReportSelection(viewer.ReportSecurity(report)))))
                      viewer.CrystalReportViewer1.ReportSource = report
                      second = Shown(viewer)
                  End Sub)
        Check(Lines(second).Skip(4).SequenceEqual(Lines(first).Skip(4)), "The second report shows:" & vbLf & second)
        Check(Messages.Count = 1 AndAlso Messages(0).Contains("Territory"), "Messages: " & String.Join(" / ", Messages))
    End Sub

    ' The other branch of each view setting: a zoom, portrait, and no group tree.
    Sub ViewSettingsComeFromBOM50703()
        Dim text = ""
        Execute("UPDATE BOM50703 SET ViewMode = 60, viewtype = 0, showgroupby = 0 WHERE RPRTNAME = 'Sales Summary'")
        Try
            RunViewer(Sub(viewer) text = Shown(viewer))
        Finally
            Execute("UPDATE BOM50703 SET ViewMode = 0, viewtype = 1, showgroupby = 1 WHERE RPRTNAME = 'Sales Summary'")
        End Try
        Check(Lines(text).Skip(1).Take(3).SequenceEqual({"Paper orientation: Portrait", "Zoom: 60", "Group tree: hidden"}), "The viewer shows:" & vbLf & text)
    End Sub

    ' With no report file the load stops at once: one message, no status bar, no report.
    Sub MissingReportFileStopsBeforeQueries()
        Dim text = "", bars = 0
        IO.File.Move(Args(0), Args(0) & ".away")
        Try
            RunViewer(Sub(viewer)
                          text = Shown(viewer)
                          bars = viewer.Controls.OfType(Of StatusBar)().Count()
                      End Sub)
        Finally
            IO.File.Move(Args(0) & ".away", Args(0))
        End Try
        Check(Messages.SequenceEqual({"File does not exist at " & Args(0) & ".  Edit the report table directory or file name"}), "Messages: " & String.Join(" / ", Messages))
        Check(text = "" And bars = 0, "The viewer went on: " & text)
    End Sub

    ' A server that refuses the login: the message names the user, and no report is shown.
    Sub WrongPasswordShowsNoReport()
        Dim text = "x"
        StartServer("Another" & Args(4))
        Try
            RunViewer(Sub(viewer) text = Shown(viewer))
        Finally
            StartServer(Args(4))
        End Try
        Check(Messages.Count = 1 AndAlso Messages(0).StartsWith("Login failed for user '" & Args(2) & "'.") AndAlso Messages(0).EndsWith(" - Opening Connection String"), "Messages: " & String.Join(" / ", Messages))
        Check(text = "", "The viewer shows " & text)
    End Sub

    Function OpenToolbox(ByVal viewer As HZCrystalViewer) As frmToolbox
        Check(viewer.ClientRectangle.Contains(viewer.btnShowToolbar.Bounds), "The toolbox button is outside the window.")
        viewer.btnShowToolbar.PerformClick()
        Dim toolbox = Application.OpenForms.OfType(Of frmToolbox)().Single()
        toolbox.Button1.PerformClick()
        Return toolbox
    End Function

    ' Toolbox job 1: its button lists each category with its report names.
    Sub ToolboxListsReports()
        Dim tree = ""
        RunViewer(Sub(viewer)
                      Using toolbox = OpenToolbox(viewer)
                          tree = String.Join("|", toolbox.TreeView1.Nodes.Cast(Of TreeNode)().Select(Function(n) n.Text & ":" & String.Join(",", n.Nodes.Cast(Of TreeNode)().Select(Function(r) r.Text))))
                      End Using
                  End Sub)
        Check(tree = "Sales:Sales Summary|Inventory:Inventory Listing", "The toolbox lists " & tree)
    End Sub

    ' Toolbox job 2: picking a report shows it in the running viewer with its view settings and the viewer's
    ' logon; a category opens none; a report whose BOM50703 row is gone gives a message and leaves the viewer.
    Sub ToolboxOpensPickedReport()
        Dim text = "", kept = False
        RunViewer(Sub(viewer)
                      Using toolbox = OpenToolbox(viewer)
                          Dim first = Shown(viewer)
                          Execute("UPDATE BOM50703 SET RPRTNAME = 'Gone' WHERE RPRTNAME = 'Inventory Listing'")
                          Try
                              toolbox.TreeView1.SelectedNode = toolbox.TreeView1.Nodes(1).Nodes(0)
                          Finally
                              Execute("UPDATE BOM50703 SET RPRTNAME = 'Inventory Listing' WHERE RPRTNAME = 'Gone'")
                          End Try
                          kept = Shown(viewer) = first
                          toolbox.TreeView1.SelectedNode = toolbox.TreeView1.Nodes(1)
                          toolbox.TreeView1.SelectedNode = toolbox.TreeView1.Nodes(1).Nodes(0)
                          text = Shown(viewer)
                      End Using
                  End Sub)
        Dim expected = {"Report file: " & IO.Path.Combine(ReportFolder, "Inventory_Listing.rpt"), "Paper orientation: Portrait", "Zoom: 75", "Group tree: hidden",
            "Table Items: ReportDb.dbo.Items (server " & Args(1) & ", database ReportDb, user " & Args(2) & ")"}
        Check(Lines(text).Take(5).SequenceEqual(expected), "The viewer shows:" & vbLf & text & vbLf & String.Join(" / ", Messages))
        Check(kept AndAlso Messages.SequenceEqual({"Check to see that 'Inventory Listing' exists in the BOM50703 table."}), "Messages: " & String.Join(" / ", Messages))
    End Sub
End Module
