' Stand-in for the host program's Windows Forms control wrappers (namespace
' com.sap.bi.et.wad.ui.Forms): each derives from the System.Windows.Forms control it wraps.
Namespace com.sap.bi.et.wad.ui.Forms

    Public Class UserControl
        Inherits System.Windows.Forms.UserControl

        ''' <summary>
        ''' The host's reset of a control to its initial look; the plain control has nothing to
        ''' reset.
        ''' </summary>
        Public Sub Reset()
        End Sub
    End Class

    Public Class Form
        Inherits System.Windows.Forms.Form

        ''' <summary>
        ''' The host's reset of a form to its initial look; the plain form has nothing to reset.
        ''' </summary>
        Public Sub Reset()
        End Sub
    End Class

    ''' <summary>
    ''' A button with the extra look settings of the host's button.
    ''' </summary>
    Public Class Button
        Inherits System.Windows.Forms.Button

        Public Property Appearance() As Syncfusion.Windows.Forms.ButtonAppearance
        Public Property ComboEditBackColor() As System.Drawing.Color
        Public Property UseVisualStyle() As Boolean
        Public Property IsMouseDown() As Boolean
    End Class

    Public Class Label
        Inherits System.Windows.Forms.Label
    End Class

    Public Class AccessibleLabel
        Inherits System.Windows.Forms.Label
    End Class

    Public Class Panel
        Inherits System.Windows.Forms.Panel
    End Class

    Public Class TextBox
        Inherits System.Windows.Forms.TextBox
    End Class

    Public Class ComboBox
        Inherits System.Windows.Forms.ComboBox
    End Class

    Public Class CheckBox
        Inherits System.Windows.Forms.CheckBox
    End Class

    Public Class GroupBox
        Inherits System.Windows.Forms.GroupBox
    End Class

    Public Class RichTextBox
        Inherits System.Windows.Forms.RichTextBox
    End Class

    Public Class TabControl
        Inherits System.Windows.Forms.TabControl
    End Class

    Public Class TabPage
        Inherits System.Windows.Forms.TabPage
    End Class

    Public Class DataGrid
        Inherits System.Windows.Forms.DataGrid

        ''' <summary>
        ''' Mono's grid starts editing its current cell when it takes the focus, and fails when
        ''' the list has no row; an empty grid takes the focus without editing.
        ''' </summary>
        Protected Overrides Sub OnEnter(ByVal e As EventArgs)
            If ListManager IsNot Nothing AndAlso ListManager.Count = 0 Then Return
            MyBase.OnEnter(e)
        End Sub
    End Class

    Public Class Splitter
        Inherits System.Windows.Forms.Splitter
    End Class

    Public Class StatusBar
        Inherits System.Windows.Forms.StatusBar
    End Class

    Public Class MainMenu
        Inherits System.Windows.Forms.MainMenu
    End Class

    Public Class MenuItem
        Inherits System.Windows.Forms.MenuItem
    End Class

    Public Class Timer
        Inherits System.Windows.Forms.Timer

        Public Sub New(ByVal iContainer As System.ComponentModel.IContainer)
            MyBase.New(iContainer)
        End Sub
    End Class

End Namespace

' Stand-in for the one enum of a paid control library that the designers set.
Namespace Syncfusion.Windows.Forms
    Public Enum ButtonAppearance
        Classic
    End Enum
End Namespace
