''' <summary>
''' Form1 creates one shared HZCrystalViewer on first read and returns that instance until another
''' is assigned.
''' </summary>
Module globals
    Private m_Form1 As HZCrystalViewer
    Public Property Form1() As HZCrystalViewer
        Get
            If m_Form1 Is Nothing Then
                m_Form1 = New HZCrystalViewer
            End If
            Return m_Form1
        End Get
        Set(ByVal Value As HZCrystalViewer)
            m_Form1 = Value
        End Set
    End Property
End Module
