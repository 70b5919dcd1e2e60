Imports System.Drawing.Drawing2D

Namespace PJControls
    ''' <summary>
    ''' Drawing shared by the PJ controls: a rounded box with its shadow. The shadow runs from
    ''' StartShadow/TopShadow inside the box's left/top edge to EndShadow/BottomShadow past its
    ''' right/bottom edge.
    ''' </summary>
    Friend Module Kresleni
        ''' <summary>
        ''' Builds the rounded outline from four quarter arcs; d is the corner diameter, capped at
        ''' the shorter side. E.g. 100x30 with radius 10 gives d = 20, and with radius 20 gives d =
        ''' 30, so the ends become fully round.
        ''' </summary>
        Friend Function Zaobleni(r As Rectangle, radius As Integer) As GraphicsPath
            Dim cesta As New GraphicsPath
            Dim d As Integer = Math.Min(Math.Max(radius, 0) * 2, Math.Min(r.Width, r.Height))
            ' A diameter of 0 or 1 (radius 0, or a box 1 px thin) gives a plain rectangle.
            If d < 2 Then
                cesta.AddRectangle(r)
                Return cesta
            End If
            ' Arc angles run clockwise from the positive x axis: top-left 180–270, top-right
            ' 270–360, bottom-right 0–90, bottom-left 90–180; the path joins the arcs with
            ' straight edges and CloseFigure adds the left one.
            cesta.AddArc(r.X, r.Y, d, d, 180, 90)
            cesta.AddArc(r.Right - d, r.Y, d, d, 270, 90)
            cesta.AddArc(r.Right - d, r.Bottom - d, d, d, 0, 90)
            cesta.AddArc(r.X, r.Bottom - d, d, d, 90, 90)
            cesta.CloseFigure()
            Return cesta
        End Function

        ''' <summary>
        ''' Paints in order shadow, fill, border, so the body covers all of the shadow but its
        ''' offset strip.
        ''' </summary>
        Friend Sub KresliBox(g As Graphics, telo As Rectangle, radius As Integer, stin As Boolean,
                             zacatek As Integer, nahore As Integer, konec As Integer, dole As Integer,
                             vypln As Color, okraj As Color, sirkaOkraje As Integer)
            ' An empty body, e.g. a control no bigger than its shadow insets, draws nothing.
            If telo.Width <= 0 OrElse telo.Height <= 0 Then Return
            g.SmoothingMode = SmoothingMode.AntiAlias
            If stin Then
                ' With PJButton defaults on a 100x40 button, the body is (0,0,95,35) and this
                ' gives (0,0,99,39), so the shadow shows as a 4 px strip on the right and bottom.
                Dim r As New Rectangle(telo.X + zacatek, telo.Y + nahore, telo.Width - zacatek + konec, telo.Height - nahore + dole)
                ' Black at alpha 110 of 255 lets the background show through the shadow.
                Using cesta = Zaobleni(r, radius), stetec As New SolidBrush(Color.FromArgb(110, Color.Black))
                    g.FillPath(stetec, cesta)
                End Using
            End If
            Using cesta = Zaobleni(telo, radius)
                Using stetec As New SolidBrush(vypln)
                    g.FillPath(stetec, cesta)
                End Using
                ' A width of 0 draws no border at all.
                If sirkaOkraje > 0 Then
                    Using pero As New Pen(okraj, sirkaOkraje)
                        g.DrawPath(pero, cesta)
                    End Using
                End If
            End Using
        End Sub
    End Module

    ''' <summary>
    ''' A button drawn as a rounded box with a border and a shadow.
    ''' </summary>
    Public Class PJButton
        Inherits Button

        Public Property BottomShadow As Integer = 4
        Public Property EndShadow As Integer = 4
        Public Property TopShadow As Integer
        Public Property StartShadow As Integer
        Public Property Shadow As Boolean = True
        Public Property Radius As Integer = 10
        Public Property NewBorderColor As Color = Color.Black
        Public Property NewBorderSize As Integer = 1

        Public Sub New()
            ' UserPaint hands all drawing to OnPaint, double buffering avoids flicker, and
            ' ResizeRedraw repaints the whole button on resize because its shape depends on the
            ' size.
            SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or
                     ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw, True)
        End Sub

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            Dim g As Graphics = e.Graphics
            ' Painting the parent's colour first makes the corners and the area around the shadow
            ' look transparent.
            g.Clear(If(Parent IsNot Nothing, Parent.BackColor, SystemColors.Control))
            ' Width - 1 and Height - 1 keep the right and bottom border stroke inside the client
            ' area.
            Dim telo As New Rectangle(0, 0, Width - 1, Height - 1)
            ' Only EndShadow and BottomShadow shrink the body; StartShadow and TopShadow only move
            ' the shadow's start inside it.
            If Shadow Then telo = New Rectangle(0, 0, Width - 1 - EndShadow, Height - 1 - BottomShadow)
            KresliBox(g, telo, Radius, Shadow, StartShadow, TopShadow, EndShadow, BottomShadow,
                      If(Enabled, BackColor, ControlPaint.Light(BackColor)), NewBorderColor, NewBorderSize)

            ' The text area is 3 px in from the sides and 2 px from the top and bottom.
            Dim vnitrek As Rectangle = Rectangle.Inflate(telo, -3, -2)
            If Image IsNot Nothing Then
                Dim y As Integer = vnitrek.Y + (vnitrek.Height - Image.Height) \ 2
                ' With ImageBeforeText or no text, the image sits at the left and the text area
                ' starts 2 px past it; otherwise the image is centred and the text is drawn over
                ' it.
                If TextImageRelation = TextImageRelation.ImageBeforeText OrElse Text = "" Then
                    g.DrawImage(Image, vnitrek.X, y, Image.Width, Image.Height)
                    vnitrek = New Rectangle(vnitrek.X + Image.Width + 2, vnitrek.Y, vnitrek.Width - Image.Width - 2, vnitrek.Height)
                Else
                    g.DrawImage(Image, vnitrek.X + (vnitrek.Width - Image.Width) \ 2, y, Image.Width, Image.Height)
                End If
            End If
            ' ContentAlignment values are bit flags: top 0x1/0x2/0x4, middle 0x10/0x20/0x40,
            ' bottom 0x100/0x200/0x400. The &H111 and &H222 masks pick the left or centre column,
            ' and the size of the value picks the row; e.g. MiddleCenter 0x20 gives Center on both
            ' axes.
            Dim a As Integer = CInt(TextAlign)
            Using format As New StringFormat
                format.Alignment = If((a And &H111) <> 0, StringAlignment.Near, If((a And &H222) <> 0, StringAlignment.Center, StringAlignment.Far))
                format.LineAlignment = If(a < &H10, StringAlignment.Near, If(a < &H100, StringAlignment.Center, StringAlignment.Far))
                Using stetec As New SolidBrush(If(Enabled, ForeColor, SystemColors.GrayText))
                    g.DrawString(Text, Font, stetec, vnitrek, format)
                End Using
            End Using
        End Sub
    End Class

    ''' <summary>
    ''' Hooks the parent's Paint to draw a rounded border and shadow around a control that does not
    ''' raise OnPaint itself (text box, combo box).
    ''' </summary>
    Friend Class RamecekNaRodici
        ''' <summary>
        ''' The control whose frame is drawn, the drawing to run, and the parent whose Paint is
        ''' hooked now.
        ''' </summary>
        Private ReadOnly ovladac As Control
        Private ReadOnly kresli As Action(Of Graphics)
        Private rodic As Control

        ''' <summary>
        ''' The frame lies outside the control's bounds, where the control cannot paint, so it is
        ''' drawn on the parent; moving, resizing or showing the control invalidates the parent so
        ''' the frame follows.
        ''' </summary>
        Friend Sub New(ovladac As Control, kresli As Action(Of Graphics))
            Me.ovladac = ovladac
            Me.kresli = kresli
            AddHandler ovladac.ParentChanged, AddressOf ZmenaRodice
            AddHandler ovladac.LocationChanged, AddressOf Prekresli
            AddHandler ovladac.SizeChanged, AddressOf Prekresli
            AddHandler ovladac.VisibleChanged, AddressOf Prekresli
        End Sub

        Private Sub ZmenaRodice(sender As Object, e As EventArgs)
            ' Unhooking the old parent first keeps a single Paint handler, so a moved control is
            ' no longer drawn on its former parent.
            If rodic IsNot Nothing Then RemoveHandler rodic.Paint, AddressOf RodicPaint
            rodic = ovladac.Parent
            If rodic IsNot Nothing Then AddHandler rodic.Paint, AddressOf RodicPaint
        End Sub

        Private Sub Prekresli(sender As Object, e As EventArgs)
            ' The whole parent is invalidated because the frame lies outside the control.
            If rodic IsNot Nothing Then rodic.Invalidate()
        End Sub

        Private Sub RodicPaint(sender As Object, e As PaintEventArgs)
            If ovladac.Visible Then kresli(e.Graphics)
        End Sub
    End Class

    ''' <summary>
    ''' A text box with a rounded border and a shadow drawn on its parent.
    ''' </summary>
    Public Class PJTextBox
        Inherits TextBox

        Public Property BottomShadow As Integer = 2
        Public Property EndShadow As Integer = 2
        Public Property TopShadow As Integer = 3
        Public Property StartShadow As Integer = 3
        Public Property Shadow As Boolean = True
        Public Property Radius As Integer = 5
        Public Property NewBorderColor As Color = Color.Navy
        Private ReadOnly ramecek As RamecekNaRodici

        Public Sub New()
            ' Bounds is in the parent's coordinates, matching the parent's Graphics. E.g. a box at
            ' (10,10) of 100x20 gives a frame at (8,8,104,24) and a shadow at (11,11,103,23).
            ' Properties are read at paint time, so a change shows at the next repaint.
            ramecek = New RamecekNaRodici(Me, Sub(g) KresliBox(g, Rectangle.Inflate(Bounds, 2, 2), Radius, Shadow, StartShadow, TopShadow,
                                                              EndShadow, BottomShadow, BackColor, NewBorderColor, 1))
        End Sub
    End Class

    ''' <summary>
    ''' A combo box with a rounded border and a shadow drawn on its parent. NewButtonColor is kept for
    ''' the designer; the drop-down button keeps the system look.
    ''' </summary>
    Public Class PJComboBox
        Inherits ComboBox

        Public Property BottomShadow As Integer = 2
        Public Property EndShadow As Integer = 2
        Public Property TopShadow As Integer = 3
        Public Property StartShadow As Integer = 3
        Public Property Shadow As Boolean = True
        Public Property Radius As Integer = 5
        Public Property NewBorderColor As Color = Color.Navy
        Public Property NewButtonColor As Color = Color.CornflowerBlue
        Private ReadOnly ramecek As RamecekNaRodici

        Public Sub New()
            ' The same frame as PJTextBox, drawn 2 px outside the combo box's bounds on its
            ' parent.
            ramecek = New RamecekNaRodici(Me, Sub(g) KresliBox(g, Rectangle.Inflate(Bounds, 2, 2), Radius, Shadow, StartShadow, TopShadow,
                                                              EndShadow, BottomShadow, BackColor, NewBorderColor, 1))
        End Sub
    End Class
End Namespace
