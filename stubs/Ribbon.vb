' Stand-in for the ribbon control library (not served here), built on Windows Forms: a tab strip whose
' pages show their panels as captioned groups of buttons; a button's click raises its Click.
Imports System.Drawing

Namespace System.Windows.Forms

    Public Enum RibbonOrbStyle
        Office_2010
    End Enum

    Public Enum RibbonTheme
        Silver
    End Enum

    Public Class Ribbon
        Inherits TabControl
        ''' <summary>
        ''' These properties are only stored and nothing in this stub reads them, so they change
        ''' neither look nor layout, whereas the ribbon library draws its caption bar, orb, theme
        ''' and tab font from them.
        ''' </summary>
        Public Property CaptionBarVisible As Boolean
        Public Property Minimized As Boolean
        Public ReadOnly Property OrbDropDown As New RibbonOrbDropDown
        Public Property OrbImage As Image
        Public Property OrbStyle As RibbonOrbStyle
        Public Property OrbVisible As Boolean
        Public Property RibbonTabFont As Font
        Public Property TabsMargin As Padding
        Public Property ThemeColor As RibbonTheme

        Public Sub New()
            Dock = DockStyle.Top
        End Sub

        Public ReadOnly Property Tabs As TabPageCollection
            Get
                Return TabPages
            End Get
        End Property
    End Class

    Public Class RibbonOrbDropDown
        Inherits Control
        Public Property BorderRoundness As Integer
    End Class

    Public Class RibbonTab
        Inherits TabPage
        Private ReadOnly row As New FlowLayoutPanel With {.Dock = DockStyle.Fill}

        Public Sub New()
            Controls.Add(row)
        End Sub

        Public ReadOnly Property Panels As ControlCollection
            Get
                Return row.Controls
            End Get
        End Property
    End Class

    Public Class RibbonPanel
        Inherits GroupBox
        Private ReadOnly row As New FlowLayoutPanel With {.AutoSize = True, .Location = New Drawing.Point(3, 16)}
        Public Property ButtonMoreVisible As Boolean

        Public Sub New()
            AutoSize = True
            Controls.Add(row)
        End Sub

        Public ReadOnly Property Items As ControlCollection
            Get
                Return row.Controls
            End Get
        End Property
    End Class

    Public Class RibbonButton
        Inherits Button
        Private ReadOnly tip As New Global.System.Windows.Forms.ToolTip
        Public Property SmallImage As Image

        Public Sub New()
            AutoSize = True
            TextImageRelation = TextImageRelation.ImageAboveText
        End Sub

        Public Property ToolTip As String
            Get
                Return tip.GetToolTip(Me)
            End Get
            Set(value As String)
                tip.SetToolTip(Me, value)
            End Set
        End Property

        Public Property ToolTipTitle As String
            Get
                Return tip.ToolTipTitle
            End Get
            Set(value As String)
                tip.ToolTipTitle = value
            End Set
        End Property
    End Class
End Namespace
