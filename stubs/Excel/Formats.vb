' Stand-in for Excel's cell-format objects (Interior, Font, Borders/Border): they store what they are given
' on the cells of their range (or, for a conditional format's font, on themselves). Nothing is drawn.

''' <summary>Where a format object keeps its settings: on a range's cells, or on itself.</summary>
Friend Class FormatStore
    Private ReadOnly _range As Range
    Private ReadOnly _prefix As String
    Private ReadOnly _own As New Dictionary(Of String, Object)

    Friend Sub New(range As Range, prefix As String)
        _range = range
        _prefix = prefix
    End Sub

    Friend Function GetValue(name As String) As Object
        If _range IsNot Nothing Then Return _range.GetFormat(_prefix & name)
        Dim result As Object = Nothing
        _own.TryGetValue(name, result)
        Return result
    End Function

    Friend Sub SetValue(name As String, value As Object)
        If _range IsNot Nothing Then _range.SetFormat(_prefix & name, value) Else _own(name) = value
    End Sub
End Class

Public Class Interior
    Private ReadOnly _store As FormatStore

    Friend Sub New(store As FormatStore)
        _store = store
    End Sub

    ''' <summary>An OLE colour (red + green*256 + blue*65536).</summary>
    Public Property Color As Object
        Get
            Return _store.GetValue("Color")
        End Get
        Set(value As Object)
            ' Color and ColorIndex are stored under separate keys in this stub, so setting one
            ' leaves the other unchanged. In Excel, setting Color also moves ColorIndex to the
            ' nearest palette entry, and setting ColorIndex changes Color.
            _store.SetValue("Color", value)
        End Set
    End Property

    Public Property ColorIndex As Object
        Get
            Return _store.GetValue("ColorIndex")
        End Get
        Set(value As Object)
            _store.SetValue("ColorIndex", value)
        End Set
    End Property

    Public Property Pattern As Object
        Get
            Return _store.GetValue("Pattern")
        End Get
        Set(value As Object)
            _store.SetValue("Pattern", value)
        End Set
    End Property

    Public Property PatternColorIndex As Object
        Get
            Return _store.GetValue("PatternColorIndex")
        End Get
        Set(value As Object)
            _store.SetValue("PatternColorIndex", value)
        End Set
    End Property

    Public Property TintAndShade As Object
        Get
            Return _store.GetValue("TintAndShade")
        End Get
        Set(value As Object)
            _store.SetValue("TintAndShade", value)
        End Set
    End Property

    Public Property PatternTintAndShade As Object
        Get
            Return _store.GetValue("PatternTintAndShade")
        End Get
        Set(value As Object)
            _store.SetValue("PatternTintAndShade", value)
        End Set
    End Property
End Class

Public Class Font
    Private ReadOnly _store As FormatStore

    Friend Sub New(store As FormatStore)
        _store = store
    End Sub

    Public Property ColorIndex As Object
        Get
            Return _store.GetValue("ColorIndex")
        End Get
        Set(value As Object)
            _store.SetValue("ColorIndex", value)
        End Set
    End Property
End Class

''' <summary>Borders(index): index 7..12 = left, top, bottom, right, inside vertical, inside horizontal.</summary>
Public Class Borders
    Private ReadOnly _range As Range

    Friend Sub New(range As Range)
        _range = range
    End Sub

    Default Public ReadOnly Property Item(Index As Integer) As Border
        Get
            ' This stub accepts any index and just keys the settings by it, while Excel raises an
            ' error for a number that is not a border index.
            Return New Border(New FormatStore(_range, "Borders(" & Index & ")."))
        End Get
    End Property
End Class

Public Class Border
    Private ReadOnly _store As FormatStore

    Friend Sub New(store As FormatStore)
        _store = store
    End Sub

    Public Property LineStyle As Object
        Get
            Return _store.GetValue("LineStyle")
        End Get
        Set(value As Object)
            _store.SetValue("LineStyle", value)
        End Set
    End Property

    Public Property Weight As Object
        Get
            Return _store.GetValue("Weight")
        End Get
        Set(value As Object)
            _store.SetValue("Weight", value)
        End Set
    End Property

    Public Property ColorIndex As Object
        Get
            Return _store.GetValue("ColorIndex")
        End Get
        Set(value As Object)
            _store.SetValue("ColorIndex", value)
        End Set
    End Property
End Class
