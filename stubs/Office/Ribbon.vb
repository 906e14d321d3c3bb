' Stand-in for the ribbon types of Excel's add-in runtime, which can't be had here: only the members
' the add-in calls, and the hooks the Excel stand-in uses to show the ribbon and raise its events.

Namespace Microsoft.Office.Core
    Public Enum RibbonControlSize
        RibbonControlSizeRegular
        RibbonControlSizeLarge
    End Enum
End Namespace

Namespace Microsoft.Office.Tools.Excel
    ''' <summary>Hands out the one ribbon factory of an add-in.</summary>
    Public Class ApplicationFactory
        Private ReadOnly ribbonFactory As New Ribbon.RibbonFactory

        Public Function GetRibbonFactory() As Ribbon.RibbonFactory
            Return ribbonFactory
        End Function
    End Class
End Namespace

Namespace Microsoft.Office.Tools.Ribbon
    ''' <summary>
    ''' Empty here; in VSTO these arguments carry the RibbonUI.
    ''' </summary>
    Public Class RibbonUIEventArgs
        Inherits EventArgs
    End Class

    ''' <summary>
    ''' Empty here; in VSTO these arguments carry the Control that raised the event.
    ''' </summary>
    Public Class RibbonControlEventArgs
        Inherits EventArgs
    End Class

    Public Class RibbonComponent
        Inherits System.ComponentModel.Component
        Public Property Name As String
        Public Property Visible As Boolean = True

        Public Sub SuspendLayout()
        End Sub

        Public Sub ResumeLayout(performLayout As Boolean)
        End Sub

        Public Sub PerformLayout()
        End Sub
    End Class

    Public Class RibbonButton
        Inherits RibbonComponent
        Private _label As String
        Private _image As Image
        Private _enabled As Boolean = True
        Public Property ControlSize As Microsoft.Office.Core.RibbonControlSize
        Public Property ShowImage As Boolean
        Public Event Click(sender As Object, e As RibbonControlEventArgs)
        ''' <summary>Raised when Label, Image or Enabled change, from whatever thread changed them.</summary>
        Public Event Changed As EventHandler

        Public Property Label As String
            Get
                Return _label
            End Get
            Set(value As String)
                _label = value
                RaiseEvent Changed(Me, EventArgs.Empty)
            End Set
        End Property

        Public Property Image As Image
            Get
                Return _image
            End Get
            Set(value As Image)
                _image = value
                RaiseEvent Changed(Me, EventArgs.Empty)
            End Set
        End Property

        Public Property Enabled As Boolean
            Get
                Return _enabled
            End Get
            Set(value As Boolean)
                _enabled = value
                RaiseEvent Changed(Me, EventArgs.Empty)
            End Set
        End Property

        Public Sub PerformClick()
            RaiseEvent Click(Me, New RibbonControlEventArgs())
        End Sub
    End Class

    Public Class RibbonGroup
        Inherits RibbonComponent
        ''' <summary>
        ''' Holds only buttons here, while a VSTO group's Items holds ribbon controls of any kind.
        ''' </summary>
        Public ReadOnly Property Items As New List(Of RibbonButton)
    End Class

    Public Class RibbonTab
        Inherits RibbonComponent
        Public Property Label As String
        Public ReadOnly Property Groups As New List(Of RibbonGroup)
    End Class

    Public Class RibbonFactory
        Friend ReadOnly Ribbons As New List(Of RibbonBase)

        Public Function CreateRibbonTab() As RibbonTab
            Return New RibbonTab()
        End Function

        Public Function CreateRibbonGroup() As RibbonGroup
            Return New RibbonGroup()
        End Function

        Public Function CreateRibbonButton() As RibbonButton
            Return New RibbonButton()
        End Function
    End Class

    Public Class RibbonBase
        Inherits RibbonComponent
        Public ReadOnly Property Factory As RibbonFactory
        Public Property RibbonType As String
        Public ReadOnly Property Tabs As New List(Of RibbonTab)
        Public Event Load(sender As Object, e As RibbonUIEventArgs)

        Public Sub New(factory As RibbonFactory)
            Me.Factory = factory
            factory.Ribbons.Add(Me)
        End Sub

        ''' <summary>Called by the host once the ribbon is built, as Excel does.</summary>
        Public Sub RaiseLoad()
            RaiseEvent Load(Me, New RibbonUIEventArgs())
        End Sub
    End Class

    Public Class RibbonCollectionBase
        Private ReadOnly factory As RibbonFactory

        Public Sub New(factory As RibbonFactory)
            Me.factory = factory
        End Sub

        Protected Function GetRibbon(Of T As RibbonBase)() As T
            Return factory.Ribbons.OfType(Of T)().FirstOrDefault()
        End Function
    End Class
End Namespace
