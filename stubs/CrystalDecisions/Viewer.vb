' Stand-in for CrystalDecisions.Windows.Forms, the Windows-only report viewer: it renders none of the
' report's data, and shows as text what it was given.
Imports CrystalDecisions.CrystalReports.Engine

Namespace CrystalDecisions.Windows.Forms
    Public Class CrystalReportViewer
        Inherits System.Windows.Forms.UserControl
        Private ReadOnly Shown As New System.Windows.Forms.TextBox With {.Multiline = True, .ReadOnly = True, .Dock = System.Windows.Forms.DockStyle.Fill}
        Private m_ReportSource As Object
        Private m_DisplayGroupTree As Boolean = True
        Private m_Zoom As Integer = 100

        Public Sub New()
            Controls.Add(Shown)
        End Sub

        Public Property ActiveViewIndex As Integer

        Public Property DisplayGroupTree As Boolean
            Get
                Return m_DisplayGroupTree
            End Get
            Set(ByVal value As Boolean)
                m_DisplayGroupTree = value
                ShowReport()
            End Set
        End Property

        Public Property ReportSource As Object
            Get
                Return m_ReportSource
            End Get
            Set(ByVal value As Object)
                m_ReportSource = value
                ShowReport()
            End Set
        End Property

        ''' <summary>
        ''' Any level is stored and printed as given, while the real viewer reads 1 as page width
        ''' and 2 as whole page.
        ''' </summary>
        Public Sub Zoom(ByVal level As Integer)
            m_Zoom = level
            ShowReport()
        End Sub

        Private Sub ShowReport()
            ' A report path given as a string shows as empty text here, unlike the real viewer,
            ' which loads the report from that path.
            Dim report = TryCast(m_ReportSource, ReportDocument)
            If report Is Nothing Then
                Shown.Text = ""
                Return
            End If
            Dim text As New System.Text.StringBuilder
            text.AppendLine("Report file: " & report.FileName)
            text.AppendLine("Paper orientation: " & report.PrintOptions.PaperOrientation.ToString())
            text.AppendLine("Zoom: " & m_Zoom)
            text.AppendLine("Group tree: " & If(m_DisplayGroupTree, "shown", "hidden"))
            ShowTables(text, "", report)
            For Each section As Section In report.ReportDefinition.Sections
                For Each subreport As SubreportObject In section.ReportObjects
                    ShowTables(text, "Subreport " & subreport.SubreportName & ", ", subreport.OpenSubreport(subreport.SubreportName))
                Next
            Next
            For Each field As ParameterFieldDefinition In report.DataDefinition.ParameterFields
                text.AppendLine("Parameter " & field.Name & ": " & String.Join("; ", field.CurrentValues))
            Next
            Shown.Text = text.ToString()
        End Sub

        Private Shared Sub ShowTables(ByVal text As System.Text.StringBuilder, ByVal prefix As String, ByVal report As ReportDocument)
            For Each table As Table In report.Database.Tables
                Dim logOn = table.LogOnInfo.ConnectionInfo
                text.AppendLine(prefix & "Table " & table.Name & ": " & table.Location & " (server " & logOn.ServerName & ", database " & logOn.DatabaseName & ", user " & logOn.UserID & ")")
            Next
        End Sub
    End Class
End Namespace
