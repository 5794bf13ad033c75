' Handles painting and mouse events for a header panel, plus a scrollable line-type list and its
' scrollbar. The header's look is kept as a string in HeaderPanel.Tag. The mouse, reset and
' default handlers set that tag and invalidate the panel, and PaintHeader reads it back to choose
' what to draw. Option Compare Text makes the Tag comparisons ignore case. ApplySelectedLineType
' copies the list's selection into the active page, updates the toolstrip, applies the line type
' to the selection and repaints. ScrollBarHandlers shifts the list's Top opposite to the scrollbar
' value.
Option Compare Text

Imports App
Imports App.Resources
Imports ObjLib
Imports System.Drawing.Drawing2D

Namespace AlnoRen
    Partial Public Class MainForm
        Inherits Form

        Partial Friend NotInheritable Class ColorPanelHandlers

            Friend Sub PaintHeader(sender As Object, e As PaintEventArgs)
                ' The header band is as wide as Host.custoncolorform and 18 units tall, starting
                ' one unit in from the corner.
                Dim headerRect As RectangleF = New RectangleF(1, 1, Host.custoncolorform.Width, 18)
                ' A tag matching GetString1079 gets a vertical gradient and a border, and a tag
                ' matching GetString1239 gets only the border. A tag matching neither draws just
                ' the white caption.
                If HeaderPanel.Tag = StringTable.GetString1079() Then
                    Using gradientBrush As LinearGradientBrush = New LinearGradientBrush(headerRect, Color.FromArgb(150, 150, 150), Color.FromArgb(90, 90, 90), LinearGradientMode.Vertical)
                        e.Graphics.FillRectangle(gradientBrush, headerRect)
                    End Using
                    Using borderPen As Pen = New Pen(Color.FromArgb(30, 30, 30))
                        ' The border is inset two units on each side, so a 200-wide band gives the
                        ' rectangle 2,2,196,14.
                        e.Graphics.DrawRectangle(borderPen, New Rectangle(2, 2, headerRect.Width - 4, headerRect.Height - 4))
                    End Using

                End If
                If HeaderPanel.Tag = StringTable.GetString1239() Then
                    Using borderPen As Pen = New Pen(Color.FromArgb(30, 30, 30))
                        e.Graphics.DrawRectangle(borderPen, New Rectangle(2, 2, headerRect.Width - 4, headerRect.Height - 4))
                    End Using
                End If
                e.Graphics.DrawString(StringTable.StringAt2726(), HeaderFont, Brushes.White, New Point(3, 2))

            End Sub

            Friend Sub HighlightHeader(sender As Object, e As MouseEventArgs)
                HeaderPanel.Tag = StringTable.GetString1239()
                HeaderPanel.Invalidate()
            End Sub

            ''' <summary>
            ''' The tag is reset and the panel invalidated before the form closes, so the header is
            ''' back in its plain state if it is shown again.
            ''' </summary>
            Friend Sub ConfirmColorSelection(sender As Object, e As MouseEventArgs)
                HeaderPanel.Tag = StringTable.GetString1079()
                HeaderPanel.Invalidate()
                Host.custoncolorform.Close()
                Host.ltypedialog()
            End Sub

            Friend Sub OnResetClicked(sender As Object, e As EventArgs)
                ResetHeader()
            End Sub

            Friend Sub ResetHeader()
                HeaderPanel.Tag = StringTable.GetString1079()
                HeaderPanel.Invalidate()
            End Sub

            Friend Sub OnDefaultClicked(sender As Object, e As EventArgs)
                ApplyDefaultHeader()
            End Sub

            Friend Sub ApplyDefaultHeader()
                HeaderPanel.Tag = StringTable.GetDefaultString()
                HeaderPanel.Invalidate()
            End Sub

            Friend Sub OnLineTypeClicked(sender As Object, e As EventArgs)
                ApplySelectedLineType()
            End Sub

            Friend Sub ApplySelectedLineType()
                ' The list index must be 0 to Count-1, and the collection is then read at index+1.
                ' A selection of 2 reads LineTypesCollection(3), and -1 (no selection) changes
                ' nothing.
                If Host.GetToolStripProperties().Parent.Parent.GetType = GetType(TabPage) AndAlso (LineTypeList.selecteditem > -1 And LineTypeList.selecteditem < RibbonSetup.MainForm.LineTypesCollection.Count) Then
                    RibbonSetup.MainForm.activePage.ActiveLineType = RibbonSetup.MainForm.LineTypesCollection(LineTypeList.selecteditem + 1)
                    Host.ToolstripLayerLayerUpdateCurrent(Host.ToolStripPropLType, 3, RibbonSetup.MainForm.activePage.ActiveLayerIndex, New Color, 0, RibbonSetup.MainForm.activePage.ActiveLineType)
                    LayerDrawing.ApplyLineTypeToSelected()
                    RibbonSetup.MainForm.glControlPaint()
                End If
            End Sub
        End Class

        Friend NotInheritable Class ScrollBarHandlers
            ''' <summary>
            ''' Both fields must be assigned before any event fires, because every handler
            ''' dereferences them.
            ''' </summary>
            Public Scrollbar As VScrollBar
            Public Handlers As ColorPanelHandlers

            Friend Sub OnScroll(sender As Object, e As ScrollEventArgs)
                ' Moving the list up by the scroll value scrolls it, so a value of 40 puts its Top
                ' at -40.
                Handlers.LineTypeList.Top = -Scrollbar.Value
            End Sub

            Friend Sub OnMouseWheel(sender As Object, e As MouseEventArgs)
                ' A negative wheel delta scrolls down by SmallChange and stops at Maximum, and a
                ' positive delta scrolls up and stops at 0. With Value 95, SmallChange 10 and
                ' Maximum 100, scrolling down gives 100.
                If e.Delta < 0 Then
                    If Me.Scrollbar.Value + Me.Scrollbar.SmallChange <= Scrollbar.Maximum Then
                        Me.Scrollbar.Value += Me.Scrollbar.SmallChange
                    Else
                        Me.Scrollbar.Value = Scrollbar.Maximum
                    End If
                Else
                    If Me.Scrollbar.Value - Me.Scrollbar.SmallChange >= 0 Then
                        Me.Scrollbar.Value -= Scrollbar.SmallChange
                    Else
                        Me.Scrollbar.Value = 0
                    End If
                End If
                Handlers.LineTypeList.Top = -Scrollbar.Value
                ' When Top falls below -Maximum+5 it is reset to -Maximum+18. With Maximum 100, a
                ' Top of -100 becomes -82.
                If Handlers.LineTypeList.Top < Me.Scrollbar.Maximum * -1 + 5 Then
                    Handlers.LineTypeList.Top = Me.Scrollbar.Maximum * -1 + 18
                End If
            End Sub
        End Class

        ''' <summary>
        ''' The rectangle stores its four edges as integer coordinates, not as a position and a
        ''' size.
        ''' </summary>
        Public Structure Rect
            Public Left As Integer
            Public Top As Integer
            Public Right As Integer
            Public Bottom As Integer
        End Structure

    End Class
End Namespace
