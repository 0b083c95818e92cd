' Stand-in for CrystalDecisions.CrystalReports.Engine, the Windows-only report engine: a report is a
' plain-text file of "Table NAME", "Parameter NAME" and "Subreport NAME" lines (see README); it holds
' the logons, locations and parameter values that it is given, and reads no data.
Imports CrystalDecisions.Shared

Namespace CrystalDecisions.CrystalReports.Engine
    Public Class ReportDocument
        Friend FileName As String
        Public ReadOnly Property Database As New Database
        Public ReadOnly Property ReportDefinition As New ReportDefinition
        Public ReadOnly Property DataDefinition As New DataDefinition
        Public ReadOnly Property PrintOptions As New PrintOptions

        ''' <summary>
        ''' Table lines after a Subreport line belong to that subreport. A missing file, or a line
        ''' that is none of the three, throws. The file's own print options replace any set before.
        ''' </summary>
        Public Sub Load(ByVal filename As String)
            Dim lines = System.IO.File.ReadAllLines(filename)
            _PrintOptions = New PrintOptions
            Dim tables = Database.Tables
            Dim section As New Section
            For Each line In lines
                If line.Trim() = "" Then Continue For
                Dim entry = line.Trim().Split(New Char() {" "c}, 2)
                Select Case If(entry.Length = 2, entry(0), "")
                    Case "Table"
                        tables.Add(New Table With {.Name = entry(1).Trim()})
                    Case "Parameter"
                        DataDefinition.ParameterFields.Add(New ParameterFieldDefinition With {.Name = entry(1).Trim()})
                    Case "Subreport"
                        Dim subreport As New SubreportObject With {.SubreportName = entry(1).Trim()}
                        tables = subreport.Report.Database.Tables
                        section.ReportObjects.Add(subreport)
                    Case Else
                        Throw New FormatException("Cannot read the line '" & line & "' of " & filename)
                End Select
            Next
            ReportDefinition.Sections.Add(section)
            Me.FileName = filename
        End Sub
    End Class

    Public Class PrintOptions
        Public Property PaperOrientation As PaperOrientation
    End Class

    Public Class Database
        Public ReadOnly Property Tables As New Tables
    End Class

    Public Class Tables
        Inherits List(Of Table)
    End Class

    Public Class Table
        Private m_LogOnInfo As New TableLogOnInfo
        Public Property Name As String
        Public Property Location As String

        ''' <summary>A copy: only ApplyLogOnInfo changes the logon that the table keeps.</summary>
        Public ReadOnly Property LogOnInfo As TableLogOnInfo
            Get
                Return New TableLogOnInfo With {.ConnectionInfo = m_LogOnInfo.ConnectionInfo}
            End Get
        End Property

        Public Sub ApplyLogOnInfo(ByVal logOnInfo As TableLogOnInfo)
            m_LogOnInfo = logOnInfo
        End Sub
    End Class

    Public Class ReportDefinition
        Public ReadOnly Property Sections As New Sections
    End Class

    Public Class Sections
        Inherits List(Of Section)
    End Class

    Public Class Section
        Public ReadOnly Property ReportObjects As New ReportObjects
    End Class

    Public Class ReportObjects
        Inherits List(Of ReportObject)
    End Class

    Public MustInherit Class ReportObject
        Public MustOverride ReadOnly Property Kind As ReportObjectKind
    End Class

    Public Class SubreportObject
        Inherits ReportObject
        Friend ReadOnly Report As New ReportDocument
        Public Property SubreportName As String

        Public Overrides ReadOnly Property Kind As ReportObjectKind
            Get
                Return ReportObjectKind.SubreportObject
            End Get
        End Property

        Public Function OpenSubreport(ByVal subreportName As String) As ReportDocument
            Return Report
        End Function
    End Class

    Public Class DataDefinition
        Public ReadOnly Property ParameterFields As New ParameterFieldDefinitions
    End Class

    Public Class ParameterFieldDefinitions
        Inherits List(Of ParameterFieldDefinition)

        ''' <summary>An unknown name throws.</summary>
        Default Public Overloads ReadOnly Property Item(ByVal name As String) As ParameterFieldDefinition
            Get
                Dim field = Find(Function(f) f.Name = name)
                If field Is Nothing Then Throw New ArgumentException("The report has no parameter named " & name)
                Return field
            End Get
        End Property
    End Class

    Public Class ParameterFieldDefinition
        Private m_CurrentValues As New ParameterValues
        Public Property Name As String

        ''' <summary>A copy, and ApplyCurrentValues keeps a copy: value objects changed later change nothing here.</summary>
        Public ReadOnly Property CurrentValues As ParameterValues
            Get
                Return m_CurrentValues.Copy()
            End Get
        End Property

        Public Sub ApplyCurrentValues(ByVal values As ParameterValues)
            m_CurrentValues = values.Copy()
        End Sub
    End Class
End Namespace
