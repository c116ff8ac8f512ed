' Stand-in for the measuring host's Probes, Probe, Tips and Tip (PCDLRN automation library), read
' from the Probe elements of a program or probe file (ProgramFile.vb).

Public Class Probes
    Private ReadOnly _list As List(Of ProbeData)

    Friend Sub New(list As List(Of ProbeData))
        _list = list
    End Sub

    ''' <summary>Shows or hides the host's probe window; the stand-in has none.</summary>
    Public Property Visible As Boolean

    Public ReadOnly Property Count As Integer
        Get
            Return _list.Count
        End Get
    End Property

    ''' <summary>1-based.</summary>
    Public Function Item(index As Integer) As Probe
        Return New Probe(_list(index - 1))
    End Function
End Class

Public Class Probe
    Private ReadOnly _data As ProbeData

    Friend Sub New(data As ProbeData)
        _data = data
    End Sub

    Public ReadOnly Property Name As String
        Get
            Return _data.Name
        End Get
    End Property

    Public ReadOnly Property Tips As Tips
        Get
            Return New Tips(_data.Tips)
        End Get
    End Property
End Class

Public Class Tips
    Private ReadOnly _list As List(Of TipData)

    Friend Sub New(list As List(Of TipData))
        _list = list
    End Sub

    Public ReadOnly Property Count As Integer
        Get
            Return _list.Count
        End Get
    End Property

    ''' <summary>1-based.</summary>
    Public Function Item(index As Integer) As Tip
        Return New Tip(_list(index - 1))
    End Function
End Class

Public Class Tip
    Private ReadOnly _data As TipData

    Friend Sub New(data As TipData)
        _data = data
    End Sub

    Public ReadOnly Property ID As String
        Get
            Return _data.ID
        End Get
    End Property

    Public ReadOnly Property Nickname As String
        Get
            Return _data.Nickname
        End Get
    End Property

    ''' <summary>Calibration date and time as the file gives them.</summary>
    Public ReadOnly Property [Date] As String
        Get
            Return _data.Date
        End Get
    End Property

    Public ReadOnly Property Time As String
        Get
            Return _data.Time
        End Get
    End Property

    Public ReadOnly Property Diam As Double
        Get
            Return _data.Diam
        End Get
    End Property

    Public ReadOnly Property MeasDiam As Double
        Get
            Return _data.MeasDiam
        End Get
    End Property

    Public ReadOnly Property PrbRdv As Double
        Get
            Return _data.PrbRdv
        End Get
    End Property

    ''' <summary>The tip's offset.</summary>
    Public ReadOnly Property XYZ As PointData
        Get
            Return New PointData With {.X = _data.X, .Y = _data.Y, .Z = _data.Z}
        End Get
    End Property
End Class
