' Stand-in for the Infragistics Windows Forms controls: Infragistics.Win.Misc.UltraLabel (built over
' System.Windows.Forms.Label) and UltraButton (built over System.Windows.Forms.Button).
Imports System.Windows.Forms

Namespace Infragistics.Win.Misc

    Public Class UltraLabel
        Inherits Label

        Private _appearance As New Appearance()

        ' The label's appearance; its text alignment is applied to the label.
        Public Property Appearance As Appearance
            Get
                Return _appearance
            End Get
            Set(value As Appearance)
                _appearance = If(value, New Appearance())
                TextAlign = _appearance.ContentAlignment()
            End Set
        End Property
    End Class

    Public Class UltraButton
        Inherits Button
    End Class

End Namespace
