' Stand-in for Topaz.SigPlusNET, the control of the Topaz LCD signature pad, a device that is not
' here. The mouse is the pen: positions on the control map linearly onto the pad's LCD of 240 x 128,
' the coordinates of every call. The pad counts as attached unless the environment variable
' SIGPAD_NOT_ATTACHED is set (to anything but an empty string). Calls that only drive the device's
' own LCD or tablet settings do nothing.
Namespace Topaz

    ''' <summary>
    ''' Ink is kept as a list of strokes in LCD coordinates. AddInk scales each mouse position down
    ''' and records it only while SetTabletState(1) is in force, and a pen-up or a change of tablet
    ''' state starts a new stroke. Hotspot counts, GetSigString, GetSigImage and OnPaint all read
    ''' that one list, and GetSigImage crops it to the box set by SetSigWindow. Unlike the real
    ''' control, which takes its ink from the pad's own tablet, ink here comes only from this
    ''' control's mouse events and is drawn on the control itself.
    ''' </summary>
    Public Class SigPlusNET
        Inherits Control

        Private Const LcdWidth As Integer = 240
        Private Const LcdHeight As Integer = 128

        Public Event PenDown As EventHandler
        Public Event PenUp As EventHandler

        Private ReadOnly _strokes As New List(Of List(Of Point))
        Private ReadOnly _hotSpots As New Dictionary(Of Integer, Rectangle)
        Private _sigWindow As New Rectangle(0, 0, LcdWidth, LcdHeight)
        Private _tabletState As Integer
        Private _newStroke As Boolean = True
        Private _imageXSize As Integer = LcdWidth
        Private _imageYSize As Integer = LcdHeight
        Private _imagePenWidth As Integer = 1

        Public Sub New()
            BackColor = Color.White
            DoubleBuffered = True
        End Sub

        Private Shared ReadOnly Property Attached As Boolean
            Get
                Return String.IsNullOrEmpty(Environment.GetEnvironmentVariable("SIGPAD_NOT_ATTACHED"))
            End Get
        End Property

        Public Function TabletConnectQuery() As Boolean
            Return Attached
        End Function

        Public Sub LCDWriteString(destination As Integer, mode As Integer, x As Integer, y As Integer, font As Font, text As String)
            ' Draws nothing, unlike the real control, which puts the text on the pad's LCD. It
            ' only throws while the pad counts as not attached, so a test write shows whether a
            ' pad is there.
            If Not Attached Then Throw New AccessViolationException("The signature pad is not attached.")
        End Sub

        Public Function LCDStringWidth(font As Font, text As String) As Integer
            Using bitmap As New Bitmap(1, 1), g As Graphics = Graphics.FromImage(bitmap)
                Return CInt(Math.Ceiling(g.MeasureString(text, font).Width))
            End Using
        End Function

        Public Sub SetTabletState(state As Integer)
            _tabletState = state
            _newStroke = True
        End Sub

        Public Sub SetSigWindow(coordinates As Integer, x As Integer, y As Integer, width As Integer, height As Integer)
            _sigWindow = New Rectangle(x, y, width, height)
            Invalidate()
        End Sub

        ''' <summary>Drops the ink points outside the signing box.</summary>
        Public Sub ClearSigWindow(mode As Integer)
            For Each stroke As List(Of Point) In _strokes
                stroke.RemoveAll(Function(p) Not _sigWindow.Contains(p))
            Next
            _strokes.RemoveAll(Function(stroke) stroke.Count = 0)
            Invalidate()
        End Sub

        Public Sub ClearTablet()
            _strokes.Clear()
            _newStroke = True
            Invalidate()
        End Sub

        Public Function NumberOfTabletPoints() As Integer
            Return _strokes.Sum(Function(stroke) stroke.Count)
        End Function

        Public Sub KeyPadAddHotSpot(key As Integer, coordinates As Integer, x As Integer, y As Integer, width As Integer, height As Integer)
            _hotSpots(key) = New Rectangle(x, y, width, height)
            Invalidate()
        End Sub

        Public Sub KeyPadClearHotSpotList()
            _hotSpots.Clear()
            Invalidate()
        End Sub

        ''' <summary>Counts the ink points inside hotspot <paramref name="key"/>.</summary>
        Public Function KeyPadQueryHotSpot(key As Integer) As Integer
            Dim area As Rectangle
            If Not _hotSpots.TryGetValue(key, area) Then Return 0
            Return _strokes.Sum(Function(stroke) stroke.FindAll(Function(p) area.Contains(p)).Count)
        End Function

        ''' <summary>The ink points as text: "x,y" pairs, a space between points and ";" between strokes.</summary>
        Public Function GetSigString() As String
            Dim strokes As New List(Of String)
            For Each stroke As List(Of Point) In _strokes
                strokes.Add(String.Join(" ", stroke.ConvertAll(Function(p) p.X & "," & p.Y)))
            Next
            Return String.Join(";", strokes)
        End Function

        Public Sub SetImageXSize(size As Integer)
            _imageXSize = size
        End Sub

        Public Sub SetImageYSize(size As Integer)
            _imageYSize = size
        End Sub

        Public Sub SetImagePenWidth(width As Integer)
            _imagePenWidth = width
        End Sub

        ''' <summary>Draws the ink of the signing box onto a white image of the set size and pen width.</summary>
        Public Function GetSigImage() As Image
            Dim image As New Bitmap(_imageXSize, _imageYSize)
            Using g As Graphics = Graphics.FromImage(image)
                g.Clear(Color.White)
                g.ScaleTransform(CSng(_imageXSize / _sigWindow.Width), CSng(_imageYSize / _sigWindow.Height))
                g.TranslateTransform(-_sigWindow.X, -_sigWindow.Y)
                DrawInk(g, _imagePenWidth / (_imageXSize / _sigWindow.Width))
            End Using
            Return image
        End Function

        Private Sub DrawInk(g As Graphics, penWidth As Double)
            Using pen As New Pen(Color.Black, CSng(penWidth))
                pen.StartCap = Drawing2D.LineCap.Round
                pen.EndCap = Drawing2D.LineCap.Round
                For Each stroke As List(Of Point) In _strokes
                    If stroke.Count = 1 Then
                        g.DrawLine(pen, stroke(0), New Point(stroke(0).X + 1, stroke(0).Y))
                    ElseIf stroke.Count > 1 Then
                        g.DrawLines(pen, stroke.ToArray())
                    End If
                Next
            End Using
        End Sub

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            e.Graphics.ScaleTransform(CSng(Width / LcdWidth), CSng(Height / LcdHeight))
            For Each area As Rectangle In _hotSpots.Values
                e.Graphics.DrawRectangle(Pens.Gray, area)
            Next
            DrawInk(e.Graphics, 1)
        End Sub

        Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
            MyBase.OnMouseDown(e)
            If Not Attached Then Return
            AddInk(e.Location)
            RaiseEvent PenDown(Me, EventArgs.Empty)
        End Sub

        Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
            MyBase.OnMouseMove(e)
            If Attached AndAlso e.Button = MouseButtons.Left Then AddInk(e.Location)
        End Sub

        Protected Overrides Sub OnMouseUp(e As MouseEventArgs)
            MyBase.OnMouseUp(e)
            If Not Attached Then Return
            _newStroke = True
            RaiseEvent PenUp(Me, EventArgs.Empty)
        End Sub

        ''' <summary>Adds a point of ink while the tablet captures (state 1).</summary>
        Private Sub AddInk(location As Point)
            If _tabletState <> 1 Then Return
            If _newStroke Then _strokes.Add(New List(Of Point))
            _newStroke = False
            _strokes(_strokes.Count - 1).Add(New Point(location.X * LcdWidth \ Math.Max(Width, 1), location.Y * LcdHeight \ Math.Max(Height, 1)))
            Invalidate()
        End Sub

        ' Calls that only drive the device's own LCD or tablet settings.
        Public Sub LCDRefresh(mode As Integer, x As Integer, y As Integer, width As Integer, height As Integer)
        End Sub

        Public Sub LCDSendGraphic(destination As Integer, mode As Integer, x As Integer, y As Integer, graphic As Bitmap)
        End Sub

        Public Sub LCDSetWindow(x As Integer, y As Integer, width As Integer, height As Integer)
        End Sub

        Public Sub LCDSetTabletMap(mode As Integer, lcdXSize As Integer, lcdYSize As Integer, xStart As Integer, yStart As Integer, xStop As Integer, yStop As Integer)
        End Sub

        Public Sub SetTabletXStart(value As Integer)
        End Sub

        Public Sub SetTabletXStop(value As Integer)
        End Sub

        Public Sub SetTabletYStart(value As Integer)
        End Sub

        Public Sub SetTabletYStop(value As Integer)
        End Sub

        Public Sub SetTabletLogicalXSize(value As Integer)
        End Sub

        Public Sub SetTabletLogicalYSize(value As Integer)
        End Sub

        Public Sub SetLCDCaptureMode(mode As Integer)
        End Sub

        Public Sub SetTranslateBitmapEnable(enable As Boolean)
        End Sub

        Public Sub SetImageFileFormat(format As Integer)
        End Sub

    End Class

End Namespace
