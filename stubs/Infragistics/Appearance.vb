' Stand-in for the Infragistics Windows Forms controls: Infragistics.Win.Appearance and the shared
' enumerations the program's forms set. A plain settings holder; the controls built over standard
' Windows Forms controls read what they need from it.
Imports System.Drawing

Namespace Infragistics.Win

    Public Enum UIElementBorderStyle
        [Default]
        None
        Solid
        Dotted
        Rounded1Etched
    End Enum

    Public Enum DefaultableBoolean
        [Default]
        [True]
        [False]
    End Enum

    Public Enum GradientStyle
        [Default]
        None
        Vertical
        Horizontal
    End Enum

    Public Enum GradientAlignment
        [Default]
        Element
    End Enum

    Public Enum TextTrimming
        [Default]
        EllipsisCharacter
    End Enum

    Public Enum HeaderStyle
        [Default]
        WindowsXPCommand
    End Enum

    Public Class Appearance
        Public Property BackColor As Color
        Public Property BackColor2 As Color
        Public Property BorderColor As Color
        Public Property ForeColor As Color
        Public Property BackGradientStyle As GradientStyle
        Public Property BackGradientAlignment As GradientAlignment
        Public Property TextTrimming As TextTrimming
        ' "Left", "Center", "Right" (empty: default, left)
        Public Property TextHAlignAsString As String = ""
        ' "Top", "Middle" (empty: default, top)
        Public Property TextVAlignAsString As String = ""

        ' The alignment as a Windows Forms ContentAlignment.
        Friend Function ContentAlignment() As ContentAlignment
            Dim h As String = If(TextHAlignAsString, "").Trim().ToLowerInvariant()
            Dim v As String = If(TextVAlignAsString, "").Trim().ToLowerInvariant()
            Select Case v
                Case "middle"
                    If h = "center" Then Return Drawing.ContentAlignment.MiddleCenter
                    If h = "right" Then Return Drawing.ContentAlignment.MiddleRight
                    Return Drawing.ContentAlignment.MiddleLeft
                Case Else
                    If h = "center" Then Return Drawing.ContentAlignment.TopCenter
                    If h = "right" Then Return Drawing.ContentAlignment.TopRight
                    Return Drawing.ContentAlignment.TopLeft
            End Select
        End Function
    End Class

End Namespace
