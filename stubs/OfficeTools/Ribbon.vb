' Stand-in for the Office tools runtime's ribbon classes: they hold the controls and settings the ribbon's
' designer code gives them and raise their events when the host (playing Office) calls PerformLoad,
' PerformClick or PerformSelectionChanged. Nothing is drawn here; the host shows the controls.
Imports System.ComponentModel
Imports System.Drawing

Namespace Microsoft.Office.Tools.Ribbon

    Public Enum RibbonControlIdType
        Custom = 0
        Office = 1
    End Enum

    Public Class RibbonControlId
        Public Property ControlIdType As RibbonControlIdType
    End Class

    Public Class RibbonUIEventArgs
        Inherits EventArgs
    End Class

    Public Class RibbonControlEventArgs
        Inherits EventArgs
    End Class

    Public Delegate Sub RibbonUIEventHandler(sender As Object, e As RibbonUIEventArgs)
    Public Delegate Sub RibbonControlEventHandler(sender As Object, e As RibbonControlEventArgs)

    ''' <summary>Base of a ribbon class: a component holding its tabs, raising Load when Office loads it.</summary>
    Public Class RibbonBase
        Inherits Component

        Public ReadOnly Property Factory As RibbonFactory
        Public ReadOnly Property Tabs As New List(Of RibbonTab)
        Public Property Name As String
        Public Property RibbonType As String

        Public Event Load As RibbonUIEventHandler

        Protected Sub New(factory As RibbonFactory)
            Me.Factory = factory
        End Sub

        ''' <summary>Office's part: the ribbon has been loaded.</summary>
        Public Sub PerformLoad()
            RaiseEvent Load(Me, New RibbonUIEventArgs())
        End Sub

        ' Layout calls of the designer code: nothing to lay out in a stand-in.
        Public Sub SuspendLayout()
        End Sub

        Public Sub ResumeLayout(performLayout As Boolean)
        End Sub
    End Class

    ''' <summary>What tabs, groups and controls share: a name and a label.</summary>
    Public MustInherit Class RibbonComponent
        Public Property Name As String
        Public Property Label As String

        ' Layout calls of the designer code: nothing to lay out in a stand-in.
        Public Sub SuspendLayout()
        End Sub

        Public Sub ResumeLayout(performLayout As Boolean)
        End Sub

        Public Sub PerformLayout()
        End Sub
    End Class

    Public Class RibbonTab
        Inherits RibbonComponent
        Public ReadOnly Property ControlId As New RibbonControlId()
        Public ReadOnly Property Groups As New List(Of RibbonGroup)
    End Class

    Public Class RibbonGroup
        Inherits RibbonComponent
        Public ReadOnly Property Items As New List(Of RibbonControl)
    End Class

    Public MustInherit Class RibbonControl
        Inherits RibbonComponent
        Public Property Visible As Boolean = True
        Public Property Enabled As Boolean = True
    End Class

    Public Class RibbonButton
        Inherits RibbonControl
        Public Property Image As Image
        Public Property ShowImage As Boolean

        Public Event Click As RibbonControlEventHandler

        ''' <summary>Office's part: the user clicked the button.</summary>
        Public Sub PerformClick()
            RaiseEvent Click(Me, New RibbonControlEventArgs())
        End Sub
    End Class

    Public Class RibbonMenu
        Inherits RibbonControl
        Public ReadOnly Property Items As New List(Of RibbonControl)
    End Class

    Public Class RibbonDropDownItem
        Public Property Label As String
        Public Property Tag As Object
    End Class

    Public Class RibbonDropDown
        Inherits RibbonControl
        Public ReadOnly Property Items As New List(Of RibbonDropDownItem)
        Public Property SelectedItemIndex As Integer

        Public ReadOnly Property SelectedItem As RibbonDropDownItem
            Get
                Return Items(SelectedItemIndex)
            End Get
        End Property

        Public Event SelectionChanged As RibbonControlEventHandler

        ''' <summary>Office's part: the user chose the item at index.</summary>
        Public Sub PerformSelectionChanged(index As Integer)
            SelectedItemIndex = index
            RaiseEvent SelectionChanged(Me, New RibbonControlEventArgs())
        End Sub
    End Class

    ''' <summary>Makes the ribbon's tabs, groups and controls.</summary>
    Public Class RibbonFactory
        Public Function CreateRibbonTab() As RibbonTab
            Return New RibbonTab()
        End Function

        Public Function CreateRibbonGroup() As RibbonGroup
            Return New RibbonGroup()
        End Function

        Public Function CreateRibbonButton() As RibbonButton
            Return New RibbonButton()
        End Function

        Public Function CreateRibbonMenu() As RibbonMenu
            Return New RibbonMenu()
        End Function

        Public Function CreateRibbonDropDown() As RibbonDropDown
            Return New RibbonDropDown()
        End Function

        Public Function CreateRibbonDropDownItem() As RibbonDropDownItem
            Return New RibbonDropDownItem()
        End Function
    End Class

End Namespace

Namespace Microsoft.Office.Tools.Excel

    ''' <summary>The runtime's factory for an Excel add-in (what Globals.Factory holds): gives the ribbon factory.</summary>
    Public Class ApplicationFactory
        Private ReadOnly _ribbonFactory As New Microsoft.Office.Tools.Ribbon.RibbonFactory()

        Public Function GetRibbonFactory() As Microsoft.Office.Tools.Ribbon.RibbonFactory
            Return _ribbonFactory
        End Function
    End Class

End Namespace
