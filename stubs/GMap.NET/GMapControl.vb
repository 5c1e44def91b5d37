' Stand-in for the GMap.NET Windows Forms map control (no registry here serves it): the members
' that LANBENO calls, written from its callers. It projects points with Web Mercator, draws the
' overlays' routes and markers over a plain EmptyTileColor background (no tiles can be had),
' turns by Bearing, drags, zooms with the wheel and shows a marker's ToolTipText under the mouse.
Imports System.Collections.ObjectModel
Imports GMap.NET
Imports GMap.NET.MapProviders

Namespace GMap.NET.WindowsForms
    Public Enum HelperLineOptions
        DontShow
    End Enum

    Public Enum ScaleModes
        [Integer]
    End Enum

    ''' <summary>
    ''' A layer of markers and routes on the map.
    ''' </summary>
    Public Class GMapOverlay
        Public Id As String
        Public ReadOnly Markers As New List(Of GMapMarker)
        Public ReadOnly Routes As New List(Of GMapRoute)
        Public Sub New(ByVal id As String)
            Me.Id = id
        End Sub
    End Class

    ''' <summary>
    ''' A marker whose lower middle stands on Position.
    ''' </summary>
    Public MustInherit Class GMapMarker
        Public Position As PointLatLng
        Public ToolTipText As String = ""
        Public Size As Size
        Protected Sub New(ByVal p As PointLatLng)
            Position = p
        End Sub
        ''' <summary>
        ''' The marker's rectangle on screen when Position is at pt.
        ''' </summary>
        Public Function Bounds(ByVal pt As Point) As Rectangle
            Return New Rectangle(pt.X - Size.Width \ 2, pt.Y - Size.Height, Size.Width, Size.Height)
        End Function
        Public MustOverride Sub OnRender(ByVal g As Graphics, ByVal pt As Point)
    End Class

    ''' <summary>
    ''' A polyline through Points, drawn with Stroke.
    ''' </summary>
    Public Class GMapRoute
        Public ReadOnly Points As List(Of PointLatLng)
        Public Name As String
        Public Stroke As Pen = New Pen(Color.MidnightBlue, 2)
        Public Sub New(ByVal points As IEnumerable(Of PointLatLng), ByVal name As String)
            Me.Points = New List(Of PointLatLng)(points)
            Me.Name = name
        End Sub
    End Class

    Public Class GMapControl
        Inherits UserControl

        Public Event OnMarkerEnter(ByVal item As GMapMarker)

        Public ReadOnly Overlays As New ObservableCollection(Of GMapOverlay)
        Public Property CanDragMap As Boolean = True
        Public Property DragButton As MouseButtons = MouseButtons.Right
        Public Property MinZoom As Integer = 2
        Public Property MaxZoom As Integer = 17
        Public Property MouseWheelZoomType As MouseWheelZoomType
        Public Property MarkersEnabled As Boolean = True
        Public Property RoutesEnabled As Boolean = True
        Public Property PolygonsEnabled As Boolean = True
        Public Property ShowCenter As Boolean = True
        ''' <summary>
        ''' GrayScaleMode, NegativeMode, ShowTileGridLines, LevelsKeepInMemmory and RetryLoadTile
        ''' are only stored in this stub and change nothing. In GMap.NET they alter how tiles are
        ''' drawn, cached or fetched.
        ''' </summary>
        Public Property GrayScaleMode As Boolean
        Public Property NegativeMode As Boolean
        Public Property ShowTileGridLines As Boolean
        Public Property HelperLineOption As HelperLineOptions
        Public Property ScaleMode As ScaleModes
        Public Property LevelsKeepInMemmory As Integer
        Public Property RetryLoadTile As Integer
        Public Property SelectedAreaFillColor As Color
        Public Property EmptyTileColor As Color = Color.Navy
        Public Property MapProvider As GMapProvider

        Private mZoom As Double = 2
        Private mBearing As Single
        Private mPosition As PointLatLng
        Private mDragging As Boolean
        Private mDragFrom As Point
        Private mDragCentre As PointF
        Private mHover As GMapMarker

        Public Sub New()
            DoubleBuffered = True
            ResizeRedraw = True
            AddHandler Overlays.CollectionChanged, Sub(s, e)
                                                       mHover = Nothing
                                                       Invalidate()
                                                   End Sub
        End Sub

        Public ReadOnly Property Manager As GMaps
            Get
                Return Singleton(Of GMaps).Instance
            End Get
        End Property

        Public Property Zoom As Double
            Get
                Return mZoom
            End Get
            Set(ByVal value As Double)
                ' This stub stores any value. GMap.NET's Zoom setter instead holds the value
                ' within MinZoom..MaxZoom. Here only OnMouseWheel clamps, so a trackbar or code
                ' can set a zoom outside that range.
                mZoom = value
                Invalidate()
            End Set
        End Property

        ''' <summary>
        ''' Degrees that the map is turned anticlockwise about the centre of the control.
        ''' </summary>
        Public Property Bearing As Single
            Get
                Return mBearing
            End Get
            Set(ByVal value As Single)
                mBearing = value
                Invalidate()
            End Set
        End Property

        ''' <summary>
        ''' The point at the centre of the control.
        ''' </summary>
        Public Property Position As PointLatLng
            Get
                Return mPosition
            End Get
            Set(ByVal value As PointLatLng)
                mPosition = value
                Invalidate()
            End Set
        End Property

        ''' <summary>
        ''' No geocoder can be reached: answers that nothing was found and leaves Position.
        ''' </summary>
        Public Function SetPositionByKeywords(ByVal keys As String) As Boolean
            Return False
        End Function

        ''' <summary>
        ''' Routes are placed on screen from their points at every drawing; this only redraws.
        ''' </summary>
        Public Sub UpdateRouteLocalPosition(ByVal route As GMapRoute)
            Invalidate()
        End Sub

        ''' <summary>
        ''' What the control shows, as a bitmap of its size.
        ''' </summary>
        Public Function ToImage() As Image
            Dim bmp As New Bitmap(Math.Max(1, Width), Math.Max(1, Height))
            Using g As Graphics = Graphics.FromImage(bmp)
                DrawMap(g)
            End Using
            Return bmp
        End Function

        ' Web Mercator: pixels of a world 256 * 2 ^ Zoom pixels wide.
        Private Function Project(ByVal p As PointLatLng) As PointF
            Dim s As Double = 256 * 2 ^ mZoom
            Dim sinLat As Double = Math.Sin(Math.Max(-85.05112878, Math.Min(85.05112878, p.Lat)) * Math.PI / 180)
            Return New PointF(CSng((p.Lng + 180) / 360 * s), CSng((0.5 - Math.Log((1 + sinLat) / (1 - sinLat)) / (4 * Math.PI)) * s))
        End Function

        Private Function Unproject(ByVal x As Double, ByVal y As Double) As PointLatLng
            Dim s As Double = 256 * 2 ^ mZoom
            Return New PointLatLng(90 - 360 * Math.Atan(Math.Exp((y / s - 0.5) * 2 * Math.PI)) / Math.PI, x / s * 360 - 180)
        End Function

        ' (x, y) turned by the bearing times iSign.
        Private Function Turn(ByVal x As Double, ByVal y As Double, ByVal iSign As Integer) As PointF
            Dim a As Double = iSign * mBearing * Math.PI / 180
            Return New PointF(CSng(x * Math.Cos(a) + y * Math.Sin(a)), CSng(-x * Math.Sin(a) + y * Math.Cos(a)))
        End Function

        Private Function ToLocal(ByVal p As PointLatLng) As PointF
            Dim c As PointF = Project(mPosition), q As PointF = Project(p)
            Dim t As PointF = Turn(q.X - c.X, q.Y - c.Y, 1)
            Return New PointF(t.X + Width / 2.0F, t.Y + Height / 2.0F)
        End Function

        Private Function FromLocal(ByVal pt As Point) As PointLatLng
            Dim c As PointF = Project(mPosition)
            Dim t As PointF = Turn(pt.X - Width / 2.0, pt.Y - Height / 2.0, -1)
            Return Unproject(c.X + t.X, c.Y + t.Y)
        End Function

        Private Sub DrawMap(ByVal g As Graphics)
            g.Clear(EmptyTileColor)
            g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
            If RoutesEnabled Then
                For Each o As GMapOverlay In Overlays
                    For Each r As GMapRoute In o.Routes
                        If r.Points.Count > 1 Then g.DrawLines(r.Stroke, r.Points.ConvertAll(AddressOf ToLocal).ToArray)
                    Next
                Next
            End If
            If MarkersEnabled Then
                For Each o As GMapOverlay In Overlays
                    For Each m As GMapMarker In o.Markers
                        m.OnRender(g, Point.Round(ToLocal(m.Position)))
                    Next
                Next
                If mHover IsNot Nothing AndAlso mHover.ToolTipText <> "" Then
                    Dim pt As Point = Point.Round(ToLocal(mHover.Position))
                    Dim sz As SizeF = g.MeasureString(mHover.ToolTipText, Font)
                    Dim box As New RectangleF(pt.X + 8, pt.Y + 4, sz.Width + 6, sz.Height + 4)
                    g.FillRectangle(Brushes.White, box)
                    g.DrawRectangle(Pens.Black, box.X, box.Y, box.Width, box.Height)
                    g.DrawString(mHover.ToolTipText, Font, Brushes.Black, box.X + 3, box.Y + 2)
                End If
            End If
            If ShowCenter Then
                g.DrawLine(Pens.Red, Width \ 2 - 5, Height \ 2, Width \ 2 + 5, Height \ 2)
                g.DrawLine(Pens.Red, Width \ 2, Height \ 2 - 5, Width \ 2, Height \ 2 + 5)
            End If
        End Sub

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            DrawMap(e.Graphics)
            MyBase.OnPaint(e)
        End Sub

        Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
            Focus()
            If CanDragMap AndAlso e.Button = DragButton Then
                mDragging = True
                mDragFrom = e.Location
                mDragCentre = Project(mPosition)
            End If
            MyBase.OnMouseDown(e)
        End Sub

        Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
            mDragging = False
            MyBase.OnMouseUp(e)
        End Sub

        Protected Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
            If mDragging Then
                Dim t As PointF = Turn(e.X - mDragFrom.X, e.Y - mDragFrom.Y, -1)
                Position = Unproject(mDragCentre.X - t.X, mDragCentre.Y - t.Y)
            Else
                ' The topmost marker under the mouse, that is the last one drawn.
                Dim hit As GMapMarker = Nothing
                For Each o As GMapOverlay In Overlays
                    For Each m As GMapMarker In o.Markers
                        If m.Bounds(Point.Round(ToLocal(m.Position))).Contains(e.Location) Then hit = m
                    Next
                Next
                If hit IsNot mHover Then
                    mHover = hit
                    Invalidate()
                    If hit IsNot Nothing Then RaiseEvent OnMarkerEnter(hit)
                End If
            End If
            MyBase.OnMouseMove(e)
        End Sub

        ''' <summary>
        ''' One zoom level a notch within MinZoom..MaxZoom; the point under the mouse becomes the
        ''' centre. The MouseWheel event follows, with Zoom already set.
        ''' </summary>
        Protected Overrides Sub OnMouseWheel(ByVal e As MouseEventArgs)
            If e.Delta <> 0 Then
                Dim p As PointLatLng = FromLocal(e.Location)
                mZoom = Math.Max(MinZoom, Math.Min(MaxZoom, mZoom + Math.Sign(e.Delta)))
                Position = p
            End If
            MyBase.OnMouseWheel(e)
        End Sub
    End Class
End Namespace

Namespace GMap.NET.WindowsForms.Markers
    Public Enum GMarkerGoogleType
        arrow
        blue
        blue_small
        blue_dot
        blue_pushpin
        brown_small
        gray_small
        green
        green_small
        green_dot
        green_pushpin
        green_big_go
        yellow
        yellow_small
        yellow_dot
        yellow_big_pause
        yellow_pushpin
        lightblue
        lightblue_dot
        lightblue_pushpin
        orange
        orange_small
        orange_dot
        pink
        pink_dot
        pink_pushpin
        purple
        purple_small
        purple_dot
        purple_pushpin
        red
        red_small
        red_dot
        red_pushpin
        red_big_stop
        black_small
        white_small
    End Enum

    ''' <summary>
    ''' A marker drawn from the bitmap given, or as a plain pin in the colour that its type names.
    ''' </summary>
    Public Class GMarkerGoogle
        Inherits GMapMarker
        Private mBitmap As Bitmap
        Private mColor As Color

        Public Sub New(ByVal p As PointLatLng, ByVal bmp As Bitmap)
            MyBase.New(p)
            mBitmap = bmp
            Size = bmp.Size
        End Sub

        Public Sub New(ByVal p As PointLatLng, ByVal type As GMarkerGoogleType)
            MyBase.New(p)
            Dim sName As String = type.ToString
            mColor = Color.FromName(sName.Split("_"c)(0))
            If Not mColor.IsKnownColor Then mColor = Color.Red
            Size = If(sName.Contains("_small") OrElse sName.Contains("_dot"), New Size(12, 20), New Size(20, 32))
        End Sub

        Public Overrides Sub OnRender(ByVal g As Graphics, ByVal pt As Point)
            Dim r As Rectangle = Bounds(pt)
            If mBitmap IsNot Nothing Then
                g.DrawImage(mBitmap, r)
            Else
                Using b As New SolidBrush(mColor)
                    g.FillPolygon(b, New Point() {pt, New Point(r.Left + 1, r.Top + r.Width \ 2), New Point(r.Right - 1, r.Top + r.Width \ 2)})
                    g.FillEllipse(b, r.X, r.Y, r.Width, r.Width)
                End Using
                g.DrawEllipse(Pens.Black, r.X, r.Y, r.Width, r.Width)
            End If
        End Sub
    End Class
End Namespace
