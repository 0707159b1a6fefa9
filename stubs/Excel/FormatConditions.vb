' Stand-in for Excel's conditional formats: the rules added to a range are kept with their settings,
' in order of priority; none is evaluated or drawn.

Public Class FormatConditions

    Friend ReadOnly List As New List(Of Object)

    Public ReadOnly Property Count As Integer
        Get
            Return List.Count
        End Get
    End Property

    ''' <summary>The rule at 1-based priority Index.</summary>
    Default Public ReadOnly Property Item(Index As Object) As Object
        Get
            Return List(CInt(Index) - 1)
        End Get
    End Property

    Public Function Add(Type As XlFormatConditionType, Optional [Operator] As Object = Nothing, Optional Formula1 As Object = Nothing) As Object
        Dim condition As New FormatCondition() With {.Type = Type, .Operator = [Operator], .Formula1 = Formula1}
        List.Add(condition)
        Return condition
    End Function

    Public Function AddDatabar() As Object
        Dim bar As New Databar(Me)
        List.Add(bar)
        Return bar
    End Function

    Public Function AddIconSetCondition() As Object
        Dim icons As New IconSetCondition()
        List.Add(icons)
        Return icons
    End Function

    Public Sub Delete()
        List.Clear()
    End Sub

End Class

Public Class FormatCondition
    Public Property Type As XlFormatConditionType
    Public Property [Operator] As Object
    Public Property Formula1 As Object
    Public ReadOnly Property Font As New Font(New FormatStore(Nothing, ""))
End Class

Public Class FormatColor
    Public Property Color As Object
    Public Property TintAndShade As Object
End Class

Public Class ConditionValue
    Public Property Type As XlConditionValueTypes
    Public Property Value As Object

    Public Sub Modify(newtype As XlConditionValueTypes, Optional newvalue As Object = Nothing)
        Type = newtype
        Value = newvalue
    End Sub
End Class

Public Class NegativeBarFormat
    Public Property ColorType As XlDataBarNegativeColorType
    Public Property BorderColorType As XlDataBarNegativeColorType
    Public ReadOnly Property Color As New FormatColor()
    Public ReadOnly Property BorderColor As New FormatColor()
End Class

Public Class DataBarBorder
    Public Property Type As XlDataBarBorderType
    Public ReadOnly Property Color As New FormatColor()
End Class

Public Class Databar
    Private ReadOnly _parent As FormatConditions

    Friend Sub New(parent As FormatConditions)
        _parent = parent
    End Sub

    Public Property ShowValue As Boolean = True
    Public ReadOnly Property MinPoint As New ConditionValue()
    Public ReadOnly Property MaxPoint As New ConditionValue()
    Public ReadOnly Property BarColor As New FormatColor()
    Public Property BarFillType As XlDataBarFillType
    Public Property Direction As Integer
    Public ReadOnly Property NegativeBarFormat As New NegativeBarFormat()
    Public ReadOnly Property BarBorder As New DataBarBorder()
    Public Property AxisPosition As XlDataBarAxisPosition
    Public ReadOnly Property AxisColor As New FormatColor()

    ''' <summary>Moves this rule to priority 1.</summary>
    Public Sub SetFirstPriority()
        _parent.List.Remove(Me)
        _parent.List.Insert(0, Me)
    End Sub
End Class

''' <summary>A built-in icon set; its name tells how many icons it has (xl5Arrows: 5).</summary>
Public Class IconSet
    Public ReadOnly Property ID As XlIconSet

    Friend Sub New(id As XlIconSet)
        Me.ID = id
    End Sub

    Public ReadOnly Property Count As Integer
        Get
            Return CInt(ID.ToString().Substring(2, 1))
        End Get
    End Property
End Class

Public Class IconSets
    Default Public ReadOnly Property Item(Index As Object) As IconSet
        Get
            Return New IconSet(CType(Index, XlIconSet))
        End Get
    End Property
End Class

Public Class IconCriterion
    Public Property Type As XlConditionValueTypes
    Public Property Value As Object
    Public Property [Operator] As Integer
End Class

''' <summary>One criterion per icon of the condition's icon set, 1-based.</summary>
Public Class IconCriteria
    Friend ReadOnly List As New List(Of IconCriterion)

    Default Public ReadOnly Property Item(Index As Object) As IconCriterion
        Get
            Return List(CInt(Index) - 1)
        End Get
    End Property
End Class

Public Class IconSetCondition
    ''' <summary>
    ''' In this stub IconSet stays Nothing until it is set, while Excel gives a new icon-set rule a
    ''' default three-icon set straight away.
    ''' </summary>
    Private _iconSet As IconSet

    ''' <summary>Excel starts a new icon-set rule with three icons.</summary>
    Public ReadOnly Property IconCriteria As New IconCriteria()

    Friend Sub New()
        SetCriteria(3)
    End Sub

    Public Property IconSet As IconSet
        Get
            Return _iconSet
        End Get
        Set(value As IconSet)
            _iconSet = value
            SetCriteria(value.Count)
        End Set
    End Property

    Public Property ReverseOrder As Boolean
    Public Property ShowIconOnly As Boolean

    Private Sub SetCriteria(count As Integer)
        IconCriteria.List.Clear()
        For i As Integer = 1 To count
            ' Each criterion starts blank here (Type 0, no Value, Operator 0), while Excel fills a
            ' new icon set's criteria with default percent thresholds.
            IconCriteria.List.Add(New IconCriterion())
        Next
    End Sub
End Class
