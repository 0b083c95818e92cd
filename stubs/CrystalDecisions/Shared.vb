' Stand-in for CrystalDecisions.Shared, the Windows-only report engine's shared types: only what the
' viewer's code uses.
Namespace CrystalDecisions.Shared
    Public Class ConnectionInfo
        Public Property ServerName As String
        Public Property UserID As String
        Public Property Password As String
        Public Property DatabaseName As String
    End Class

    Public Class TableLogOnInfo
        Public Property ConnectionInfo As New ConnectionInfo
    End Class

    Public Enum PaperOrientation
        DefaultPaperOrientation
        Portrait
        Landscape
    End Enum

    ''' <summary>
    ''' Only the subreport kind exists here, unlike the library's enum, which also lists field,
    ''' text, line, box and other report object kinds.
    ''' </summary>
    Public Enum ReportObjectKind
        SubreportObject
    End Enum

    Public Enum RangeBoundType
        NoBound
        BoundExclusive
        BoundInclusive
    End Enum

    Public MustInherit Class ParameterValue
        Friend Function Copy() As ParameterValue
            Return CType(MemberwiseClone(), ParameterValue)
        End Function
    End Class

    Public Class ParameterDiscreteValue
        Inherits ParameterValue
        Public Property Value As Object

        Public Overrides Function ToString() As String
            Return CStr(Value)
        End Function
    End Class

    Public Class ParameterRangeValue
        Inherits ParameterValue
        Public Property StartValue As Object
        Public Property EndValue As Object
        Public Property LowerBoundType As RangeBoundType
        Public Property UpperBoundType As RangeBoundType

        Public Overrides Function ToString() As String
            Return "from " & CStr(StartValue) & " to " & CStr(EndValue)
        End Function
    End Class

    Public Class ParameterValues
        Inherits List(Of ParameterValue)

        Friend Function Copy() As ParameterValues
            Dim values As New ParameterValues
            For Each value In Me
                values.Add(value.Copy())
            Next
            Return values
        End Function
    End Class
End Namespace
