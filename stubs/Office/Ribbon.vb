' Stand-in for the Office/VSTO ribbon types (Microsoft.Office.Tools.Ribbon, Microsoft.Office.Core):
' plain objects that keep what the add-in's designer code sets, so that the host stand-in can
' show them and raise their events.
Namespace Microsoft.Office.Core
    Public Enum RibbonControlSize
        RibbonControlSizeRegular = 0
        RibbonControlSizeLarge = 1
    End Enum

    Public Enum MsoCTPDockPosition
        msoCTPDockPositionLeft = 0
        msoCTPDockPositionTop = 1
        msoCTPDockPositionRight = 2
        msoCTPDockPositionBottom = 3
        msoCTPDockPositionFloating = 4
    End Enum
End Namespace

Namespace Microsoft.Office.Tools.Ribbon
    Public Interface IRibbonExtension
    End Interface

    Public Class RibbonUIEventArgs
        Inherits EventArgs
    End Class

    Public Class RibbonControlEventArgs
        Inherits EventArgs
        Public Property Control As RibbonControl
    End Class

    Public Class RibbonFactory
        Public Function CreateRibbonTab() As RibbonTab
            Return New RibbonTab
        End Function
        Public Function CreateRibbonGroup() As RibbonGroup
            Return New RibbonGroup
        End Function
        Public Function CreateRibbonButton() As RibbonButton
            Return New RibbonButton
        End Function
        Public Function CreateRibbonMenu() As RibbonMenu
            Return New RibbonMenu
        End Function
        Public Function CreateRibbonSeparator() As RibbonSeparator
            Return New RibbonSeparator
        End Function
    End Class

    Public Class RibbonComponent
        Inherits System.ComponentModel.Component
        Public Property Name As String
        Public Property Label As String
        ''' <summary>
        ''' These layout calls do nothing in this stub, whereas in VSTO they pause and resume the
        ''' ribbon's layout while designer code adds controls.
        ''' </summary>
        Public Sub SuspendLayout()
        End Sub
        Public Sub ResumeLayout(performLayout As Boolean)
        End Sub
        Public Sub PerformLayout()
        End Sub
    End Class

    Public Class RibbonControl
        Inherits RibbonComponent
        Public Property ControlSize As Microsoft.Office.Core.RibbonControlSize
        Public Property Image As System.Drawing.Image
        Public Property ShowImage As Boolean
        Public Property ScreenTip As String
        Public Property SuperTip As String
    End Class

    Public Class RibbonButton
        Inherits RibbonControl
        Public Event Click As EventHandler(Of RibbonControlEventArgs)
        ''' <summary>What the host does when the user clicks the button.</summary>
        Public Sub PerformClick()
            RaiseEvent Click(Me, New RibbonControlEventArgs With {.Control = Me})
        End Sub
    End Class

    Public Class RibbonSeparator
        Inherits RibbonControl
    End Class

    Public Class RibbonMenu
        Inherits RibbonControl
        ''' <summary>
        ''' This is an open list that can be changed at any time. In VSTO, a menu's items can be
        ''' changed after the ribbon loads only when the menu is Dynamic.
        ''' </summary>
        Public ReadOnly Property Items As New List(Of RibbonControl)
    End Class

    Public Class RibbonGroup
        Inherits RibbonComponent
        Public ReadOnly Property Items As New List(Of RibbonControl)
    End Class

    Public Class RibbonTab
        Inherits RibbonComponent
        Public ReadOnly Property Groups As New List(Of RibbonGroup)
    End Class

    Public Class RibbonBase
        Inherits System.ComponentModel.Component
        Implements IRibbonExtension

        Public Sub New(factory As RibbonFactory)
            Me.Factory = factory
        End Sub
        Public ReadOnly Property Factory As RibbonFactory
        Public ReadOnly Property Tabs As New List(Of RibbonTab)
        Public Property Name As String
        Public Property RibbonType As String
        Public Event Load As EventHandler(Of RibbonUIEventArgs)
        ''' <summary>What the host does once the ribbon is shown.</summary>
        Public Sub OnLoad()
            RaiseEvent Load(Me, New RibbonUIEventArgs)
        End Sub
    End Class
End Namespace
