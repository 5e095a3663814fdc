' Stand-in for the maker's Windows Forms control library (Secullum.ControlsNet), which can't be
' had here. Each control is the plain Windows Forms control it extends; only secTEXT adds a member.
Imports System.Windows.Forms

Namespace Secullum.ControlsNet

    Public Class secBOTAO
        Inherits Button
    End Class

    Public Class secFLATBOTAO
        Inherits Button
    End Class

    Public Class secCOMBOBOX
        Inherits ComboBox
    End Class

    Public Class secPANEL
        Inherits Panel
    End Class

    Public Class secMASKED
        Inherits MaskedTextBox
    End Class

    Public Class secTEXT
        Inherits TextBox

        ''' <summary>
        ''' Moves the focus to the next control once MaxLength characters are typed.
        ''' </summary>
        Public Property AutoTab As Boolean

        Protected Overrides Sub OnTextChanged(e As EventArgs)
            MyBase.OnTextChanged(e)
            If AutoTab AndAlso Focused AndAlso TextLength >= MaxLength Then
                Parent.SelectNextControl(Me, True, True, True, True)
            End If
        End Sub
    End Class

End Namespace
