' Replaces the stock radio button drawing with a custom-painted one: a 12-unit ring at the left
' edge, vertically centred, a 7-unit dot filled inside it when checked, and the text starting 6
' units right of the ring. Each colour or style property keeps its value in a backing field and
' calls Invalidate, so a change shows at the next paint. OnPaint chooses the normal or disabled
' palette from Enabled, clears the whole control to BackColor and redraws everything without
' calling the base painting.
Imports System.ComponentModel
Imports System.Drawing.Drawing2D

Namespace CustControl
Public Class CustomRadioButton
    Inherits RadioButton

#Region "Properties"
    ''' <summary>
    ''' While checked, this colour draws both the ring outline and the inner dot.
    ''' </summary>
    Private checkedColorField As Color = Color.FromArgb(255, 0, 151, 186)
    Public Property CheckedColor As Color
        Get
            Return checkedColorField
        End Get
        Set(value As Color)
            checkedColorField = value
            Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' Used only while unchecked, either as the ring outline or, with UncheckedSolidStyle, as a
    ''' filled disc.
    ''' </summary>
    Private unCheckedColorField As Color = Color.FromArgb(255, 32, 81, 95)
    Public Property UnCheckedColor As Color
        Get
            Return unCheckedColorField
        End Get
        Set(value As Color)
            unCheckedColorField = value
            Invalidate()
        End Set
    End Property

    Private disabledForeColorField As Color = Color.FromArgb(255, 100, 119, 123)
    Public Property DisabledForeColor As Color
        Get
            Return disabledForeColorField
        End Get
        Set(value As Color)
            disabledForeColorField = value
            Invalidate()
        End Set
    End Property

    Private disabledBackColorField As Color = Color.FromArgb(255, 26, 63, 74)
    Public Property DisabledBackColor As Color
        Get
            Return disabledBackColorField
        End Get
        Set(value As Color)
            disabledBackColorField = value
            Invalidate()
        End Set
    End Property

    Private disabledCheckedBackColorField As Color = Color.FromArgb(255, 14, 105, 127)
    Public Property DisabledCheckedBackColor As Color
        Get
            Return disabledCheckedBackColorField
        End Get
        Set(value As Color)
            disabledCheckedBackColorField = value
            Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' When True, an unchecked button shows a solid disc instead of an outlined ring.
    ''' </summary>
    Private uncheckedSolidStyleField As Boolean = False
    <DefaultValue(False)>
    Public Property UncheckedSolidStyle As Boolean
        Get
            Return uncheckedSolidStyleField
        End Get
        Set(value As Boolean)
            uncheckedSolidStyleField = value
            Invalidate()
        End Set
    End Property
#End Region

    Public Sub New()
        ' A height of at least 21 leaves room for the 12-unit ring with some margin.
        MinimumSize = New Size(0, 21)
        Padding = New Padding(10, 0, 0, 0)
    End Sub

    <System.Diagnostics.DebuggerStepThrough()>
    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        Dim g As Graphics = e.Graphics
        g.SmoothingMode = SmoothingMode.AntiAlias

        ' The text is drawn at X = outterSize + 6, which is 18.
        Dim outterSize As Single = 12
        Dim innerSize As Single = 7

        'Outter
        Dim outterBox As New RectangleF
        Dim outterX As Single = 0.5F
        ' Centres the ring vertically: with Height 21 the top is (21 - 12) / 2 = 4.5.
        Dim outterY As Single = (Height - outterSize) / 2
        outterBox.X = outterX
        outterBox.Y = outterY
        outterBox.Width = outterSize
        outterBox.Height = outterSize

        'Innner
        Dim innerBox As New RectangleF()
        ' Centres the dot in the ring: with Height 21, X = 0.5 + (12 - 7) / 2 = 3 and Y = (21 - 7)
        ' / 2 = 7.
        Dim innerX As Single = outterBox.X + (outterBox.Width - innerSize) / 2
        Dim innerY As Single = (Height - innerSize) / 2
        innerBox.X = innerX
        innerBox.Y = innerY
        innerBox.Width = innerSize
        innerBox.Height = innerSize

        Dim innerColor As Color = checkedColorField
        Dim outterColor As Color = unCheckedColorField
        Dim textColor As Color = ForeColor

        ' Disabled replaces all three colours, so a disabled checked button draws ring and dot in
        ' DisabledCheckedBackColor and an unchecked one uses DisabledBackColor.
        If Not Enabled Then
            textColor = DisabledForeColor
            outterColor = DisabledBackColor
            innerColor = DisabledCheckedBackColor
        End If

        ' The pen starts in the checked colour for the checked ring; the unchecked outline branch
        ' recolours it before drawing.
        Using outterPen As New Pen(innerColor, 1.6F)
            Using innerBrush As New SolidBrush(innerColor)
                Using foreBrush As New SolidBrush(textColor)
                    ' Base painting is skipped, so clearing to BackColor erases whatever was drawn
                    ' before.
                    g.Clear(BackColor)

                    If Checked Then
                        'Outter
                        g.DrawEllipse(outterPen, outterBox)
                        'Inner
                        g.FillEllipse(innerBrush, innerBox)
                    Else
                        If uncheckedSolidStyleField Then
                            'Outter
                            Using outterBrush As New SolidBrush(outterColor)
                                g.FillEllipse(outterBrush, outterBox)
                            End Using
                        Else
                            outterPen.Color = outterColor
                            g.DrawEllipse(outterPen, outterBox)
                        End If
                    End If

                    'Text
                    g.DrawString(Text, Font, foreBrush, outterSize + 6, (Height - TextRenderer.MeasureText(Text, Font).Height) / 2)
                End Using
            End Using
        End Using
    End Sub
End Class
End Namespace
