' Turns fixed path strings and hex color strings into 16×16 icons, one public function per File
' menu entry. Every function follows the same sequence: start a new DrawingGroup, add
' GeometryDrawing layers in back-to-front order, wrap the group in a DrawingBrush, paint a 16×16
' Rectangle with it and put that Rectangle in a 16×16 Viewbox. All functions share one set of
' Shared fields as scratch variables, and each function reassigns every field it uses before it
' reads it. The result of one call therefore never depends on an earlier call. ColorFromExadecimal
' is the single helper. It turns each "#AARRGGBB" or "#RRGGBB" string into a new SolidColorBrush.
Imports System.Windows.Controls.Primitives
Imports System.Windows.Media.Effects
'----------------------------------------------
''' <summary>
''' Builds the File menu icons as WPF vector drawings. Every public function creates a new 16×16
''' Viewbox on each call, so each result can go into its own menu item. A WPF element can have only
''' one parent, so one instance placed in two menu items would raise an error.
''' </summary>
Public Class IconosMenuArchivo
    '----------------------------------------------
    Private Shared myDrawingGroup As DrawingGroup = New DrawingGroup()
    ''' <summary>
    ''' Five reusable slots for the layers of an icon. Each builder assigns a New GeometryDrawing to
    ''' a slot before filling it, so the object a slot held earlier stays with the icon that
    ''' received it and is never changed again. Icons that need more than five layers use local
    ''' variables for the extra ones.
    ''' </summary>
    Private Shared myGeometryDrawing01 As New GeometryDrawing()
    Private Shared myGeometryDrawing02 As New GeometryDrawing()
    Private Shared myGeometryDrawing03 As New GeometryDrawing()
    Private Shared myGeometryDrawing04 As New GeometryDrawing()
    Private Shared myGeometryDrawing05 As New GeometryDrawing()
    ''' <summary>
    ''' Receives a new DrawingBrush on every call. The DrawingBrush is the link between the vector
    ''' DrawingGroup and the Rectangle that displays it.
    ''' </summary>
    Private Shared myDrawingBrush As New DrawingBrush()
    ''' <summary>
    ''' A Rectangle is used because a Drawing is not a UIElement and cannot be placed in a menu
    ''' directly. Filling a Shape with a DrawingBrush is how the vector drawing becomes visible.
    ''' </summary>
    Private Shared myRectangle As New Rectangle()
    ''' <summary>
    ''' Holds the element that each builder returns. It is replaced before every return, so a caller
    ''' that keeps the returned Viewbox is not affected by later calls.
    ''' </summary>
    Private Shared myViewbox As New Viewbox()
    '----------------------------------------------
    Public Shared Function IconoArchivoNuevo() As Viewbox
        ' A new group is required on every call. Adding children to a group that an earlier icon
        ' still uses would also change that earlier icon, because the brush renders the live
        ' group.
        myDrawingGroup = New DrawingGroup()
        '------------------------------------------------------------------------
        myGeometryDrawing01 = New GeometryDrawing()
        ' ColorFromExadecimal reads "#00FFFFFF" as alpha 0x00 = 0 and red, green and blue 0xFF =
        ' 255. The result is a fully transparent brush, so this layer paints nothing visible.
        myGeometryDrawing01.Brush = ColorFromExadecimal("#00FFFFFF")
        ' The path traces the full square from (0,0) to (16,16). The "F1" prefix selects the
        ' Nonzero fill rule. The square is invisible, but it fixes the bounds of the drawing at
        ' 0..16 on both axes. The DrawingBrush stretches those bounds over the Rectangle, so
        ' coordinate 8 stays the center of the icon. Without this square, the bounds would shrink
        ' to the union of the visible shapes, and the icon would be enlarged and shifted.
        myGeometryDrawing01.Geometry = Geometry.Parse("F1M16,16L0,16 0,0 16,0z")
        ' A DrawingGroup renders its children in the order they were added, and later children
        ' paint over earlier ones. Reordering these Add calls changes which color wins where
        ' shapes overlap.
        myDrawingGroup.Children.Add(myGeometryDrawing01)
        '------------------------------------------------------------------------
        myGeometryDrawing02 = New GeometryDrawing()
        myGeometryDrawing02.Brush = ColorFromExadecimal("#FFF6F6F6")
        ' One Geometry.Parse call per layer builds a new StreamGeometry from path markup. A
        ' malformed string makes Parse throw, so a typo in any path stops the whole icon from
        ' being built, not just that layer.
        myGeometryDrawing02.Geometry = Geometry.Parse("F1M15,5.52L15,13C15,13.97,14.299,15,13,15L7,15C6.031,15,5,14.299,5,13L5,9 3,9 3,8.121 2.379,8.742 0.257,6.621 0.878,6 0,6 0,3 0.878,3 0.257,2.379 2.379,0.257 3,0.877999999999999 3,0 6,0 6,0.877999999999999 6.621,0.257 8.742,2.379 8.121,3 9,3 12.069,3z")
        myDrawingGroup.Children.Add(myGeometryDrawing02)
        '------------------------------------------------------------------------
        myGeometryDrawing03 = New GeometryDrawing()
        ' Colors given with an "FF" alpha prefix are fully opaque. For this one,
        ' ColorFromExadecimal yields A=255 and R=G=B=0x42=66.
        myGeometryDrawing03.Brush = ColorFromExadecimal("#FF424242")
        myGeometryDrawing03.Geometry = Geometry.Parse("F1M14,6.1362L14,13.0002C14,13.0002,13.965,14.0002,12.965,14.0002L6.965,14.0002C6.965,14.0002,6,14.0002,6,13.0002L6,8.1442 6.598,8.7422 7,8.3402 7,13.0002 13,13.0002 13,9.0002 13,8.0002 13,7.0002 11,7.0002 11,5.0002 9,5.0002 9,4.0002 11.625,4.0002z")
        myDrawingGroup.Children.Add(myGeometryDrawing03)
        '------------------------------------------------------------------------
        myGeometryDrawing04 = New GeometryDrawing()
        myGeometryDrawing04.Brush = ColorFromExadecimal("#FFF0EFF1")
        myGeometryDrawing04.Geometry = Geometry.Parse("F1M13,7L13,13 7,13 7,8.363 8.742,6.621 8.121,6 9,6 9,5 11,5 11,7z")
        myDrawingGroup.Children.Add(myGeometryDrawing04)
        '------------------------------------------------------------------------
        myGeometryDrawing05 = New GeometryDrawing()
        myGeometryDrawing05.Brush = ColorFromExadecimal("#FFC27D1A")
        ' Several "M ... z" subpaths in one string become separate figures of one geometry, all
        ' filled with the same brush. Under the Nonzero rule (F1), a region is left empty only
        ' where the winding of overlapping figures cancels out.
        myGeometryDrawing05.Geometry = Geometry.Parse("F1M5,5L4,5 4,4 5,4z M8,4L5.707,4 7.328,2.379 6.621,1.671 5,3.292 5,1 4,1 4,3.292 2.379,1.671 1.671,2.379 3.292,4 1,4 1,5 3.292,5 1.671,6.621 2.379,7.328 4,5.707 4,8 5,8 5,5.707 6.621,7.328 7.328,6.621 5.707,5 8,5z")
        myDrawingGroup.Children.Add(myGeometryDrawing05)
        '------------------------------------------------------------------------
        myDrawingBrush = New DrawingBrush()
        ' A DrawingBrush uses Stretch.Fill by default, and its viewbox is the bounds of the
        ' drawing. Because the transparent square makes those bounds exactly 16×16, the drawing
        ' maps one unit to one pixel of the 16×16 Rectangle.
        myDrawingBrush.Drawing = myDrawingGroup
        '------------------------------------------------------------------------
        myRectangle = New Rectangle()
        ' The Rectangle size matches the 0..16 coordinate space of the paths. The brush therefore
        ' does not distort the aspect ratio. Changing only one of Width or Height would stretch
        ' the icon along one axis.
        myRectangle.Width = 16
        myRectangle.Height = 16
        myRectangle.Fill = myDrawingBrush
        '------------------------------------------------------------------------
        myViewbox = New Viewbox()
        ' The Viewbox scales its child uniformly to fit its own size. With both set to 16, the
        ' scale is 1. Setting the Viewbox to 32×32 would render the same 16-unit Rectangle at
        ' twice the size without touching the paths.
        myViewbox.Width = 16
        myViewbox.Height = 16
        ' Assigning Child makes the Viewbox the parent of this Rectangle. That is why the
        ' Rectangle and brush chain must also be new on every call.
        myViewbox.Child = myRectangle
        '------------------------------------------------------------------------
        Return myViewbox
    End Function
    '----------------------------------------------
    Public Shared Function IconoArchivoOpen() As Viewbox
        ' Same build sequence as IconoArchivoNuevo with four layers: the transparent frame, a
        ' light layer, a colored layer and a light fill layer on top. The fifth field is not
        ' touched here.
        myDrawingGroup = New DrawingGroup()
        '------------------------------------------------------------------------
        myGeometryDrawing01 = New GeometryDrawing()
        myGeometryDrawing01.Brush = ColorFromExadecimal("#00FFFFFF")
        myGeometryDrawing01.Geometry = Geometry.Parse("F1M16,16L0,16 0,0 16,0z")
        myDrawingGroup.Children.Add(myGeometryDrawing01)
        '------------------------------------------------------------------------
        myGeometryDrawing02 = New GeometryDrawing()
        myGeometryDrawing02.Brush = ColorFromExadecimal("#FFF6F6F6")
        ' This path ends without "z". A filled figure is still painted as if it were closed back
        ' to its start point, so the fill is the same. Only a stroke, which none of these drawings
        ' set, would show the missing edge.
        myGeometryDrawing02.Geometry = Geometry.Parse("F1M14,0.9688L6.884,0.9688 5.884,2.9688 3,2.9688C2.03,2.9688,1,3.6698,1,4.9688L1,6.9688 0,6.9688 0,8.1648 2.323,13.9688 14,13.9688C14,13.9688 14.86,13.9478 15.43,13.4038 15.773,13.0718 16,12.5858 16,11.9688L16,2.9688C16,1.6658,14.995,0.9688,14,0.9688")
        myDrawingGroup.Children.Add(myGeometryDrawing02)
        '------------------------------------------------------------------------
        myGeometryDrawing03 = New GeometryDrawing()
        myGeometryDrawing03.Brush = ColorFromExadecimal("#FFDCB67A")
        ' Parsed with ColorFromExadecimal as A=0xFF=255, R=0xDC=220, G=0xB6=182, B=0x7A=122.
        myGeometryDrawing03.Geometry = Geometry.Parse("F1M14,2C14,2,15,2,15,3L15,12C15,13,14,12.984,14,12.984L14,3 8,3 7,5 3,5 3,8 11,8 14,13 3,13 1,8 2,8 2,5C2,4,3.236,4,3,4L6.5,4 7.5,2z")
        myDrawingGroup.Children.Add(myGeometryDrawing03)
        '------------------------------------------------------------------------
        myGeometryDrawing04 = New GeometryDrawing()
        myGeometryDrawing04.Brush = ColorFromExadecimal("#FFF0EFF1")
        ' Added last, so it paints over the colored layer wherever the two overlap.
        myGeometryDrawing04.Geometry = Geometry.Parse("F1M3,7.9688L3,4.9688 7,4.9688 8,2.9688 14,2.9688 14,12.9688 11,7.9688z")
        myDrawingGroup.Children.Add(myGeometryDrawing04)
        '------------------------------------------------------------------------
        myDrawingBrush = New DrawingBrush()
        myDrawingBrush.Drawing = myDrawingGroup
        '------------------------------------------------------------------------
        myRectangle = New Rectangle()
        myRectangle.Width = 16
        myRectangle.Height = 16
        myRectangle.Fill = myDrawingBrush
        '------------------------------------------------------------------------
        myViewbox = New Viewbox()
        myViewbox.Width = 16
        myViewbox.Height = 16
        myViewbox.Child = myRectangle
        '------------------------------------------------------------------------
        Return myViewbox
    End Function
    '----------------------------------------------
    Public Shared Function IconoArchivoInsertarTexto() As Viewbox
        ' Five layers, built in the same order as IconoArchivoNuevo. Only the path strings and the
        ' fifth color differ.
        myDrawingGroup = New DrawingGroup()
        '------------------------------------------------------------------------
        myGeometryDrawing01 = New GeometryDrawing()
        myGeometryDrawing01.Brush = ColorFromExadecimal("#00FFFFFF")
        myGeometryDrawing01.Geometry = Geometry.Parse("F1M16,16L0,16 0,0 16,0z")
        myDrawingGroup.Children.Add(myGeometryDrawing01)
        '------------------------------------------------------------------------
        myGeometryDrawing02 = New GeometryDrawing()
        myGeometryDrawing02.Brush = ColorFromExadecimal("#FFF6F6F6")
        ' The value 0.000200000000000422 is a floating-point residue of 0.0002. It sits inside the
        ' 0..16 frame, so it does not change the bounds of the drawing.
        myGeometryDrawing02.Geometry = Geometry.Parse("F1M16,5.5562L16,14.0002C16,14.9702,15.299,16.0002,13.999,16.0002L6,16.0002C5.03,16.0002,4,15.2992,4,14.0002L4,8.0002 2,8.0002 2,6.0002 0,6.0002 0,2.0002 2,2.0002 2,0.000200000000000422 6,0.000200000000000422 6,2.0002 12.061,2.0002z")
        myDrawingGroup.Children.Add(myGeometryDrawing02)
        '------------------------------------------------------------------------
        myGeometryDrawing03 = New GeometryDrawing()
        myGeometryDrawing03.Brush = ColorFromExadecimal("#FF424242")
        ' The first four subpaths are separate small rectangles. The last subpath is a larger
        ' outline. All of them share one opaque brush and one Nonzero fill.
        myGeometryDrawing03.Geometry = Geometry.Parse("F1M13,12L7,12 7,13 13,13z M13,10L7,10 7,11 13,11z M13,8L7,8 7,9 13,9z M10,6L7,6 7,7 10,7z M15,6L15,14C15,14,14.965,15,13.965,15L5.965,15C5.965,15,5,15,5,14L5,8 6,8 6,14 14,14 14,7 11,7 11,4 8,4 8,3 11.641,3z")
        myDrawingGroup.Children.Add(myGeometryDrawing03)
        '------------------------------------------------------------------------
        myGeometryDrawing04 = New GeometryDrawing()
        myGeometryDrawing04.Brush = ColorFromExadecimal("#FFF0EFF1")
        ' Painted above the dark layer. Where its rectangles coincide with the dark ones, the
        ' lighter color is the one that stays visible.
        myGeometryDrawing04.Geometry = Geometry.Parse("F1M13,9L7,9 7,8 13,8z M13,11L7,11 7,10 13,10z M13,13L7,13 7,12 13,12z M11,7L11,4 8,4 8,6 10,6 10,7 7,7 7,6 6,6 6,8 6,14 14,14 14,7z")
        myDrawingGroup.Children.Add(myGeometryDrawing04)
        '------------------------------------------------------------------------
        myGeometryDrawing05 = New GeometryDrawing()
        myGeometryDrawing05.Brush = ColorFromExadecimal("#FF388A34")
        ' The green layer is added last, so it is drawn on top of every other layer.
        myGeometryDrawing05.Geometry = Geometry.Parse("F1M7,5L5,5 5,7 3,7 3,5 1,5 1,3 3,3 3,1 5,1 5,3 7,3z")
        myDrawingGroup.Children.Add(myGeometryDrawing05)
        '------------------------------------------------------------------------
        myDrawingBrush = New DrawingBrush()
        myDrawingBrush.Drawing = myDrawingGroup
        '------------------------------------------------------------------------
        myRectangle = New Rectangle()
        myRectangle.Width = 16
        myRectangle.Height = 16
        myRectangle.Fill = myDrawingBrush
        '------------------------------------------------------------------------
        myViewbox = New Viewbox()
        myViewbox.Width = 16
        myViewbox.Height = 16
        myViewbox.Child = myRectangle
        '------------------------------------------------------------------------
        Return myViewbox
    End Function
    '----------------------------------------------
    Public Shared Function IconoArchivoSave() As Viewbox
        ' Four layers. The dark-blue layer outlines the shape, and the light layer added after it
        ' fills the inner region it leaves open.
        myDrawingGroup = New DrawingGroup()
        '------------------------------------------------------------------------
        myGeometryDrawing01 = New GeometryDrawing()
        myGeometryDrawing01.Brush = ColorFromExadecimal("#00FFFFFF")
        myGeometryDrawing01.Geometry = Geometry.Parse("F1M16,16L0,16 0,0 16,0z")
        myDrawingGroup.Children.Add(myGeometryDrawing01)
        '------------------------------------------------------------------------
        myGeometryDrawing02 = New GeometryDrawing()
        myGeometryDrawing02.Brush = ColorFromExadecimal("#FFF6F6F6")
        myGeometryDrawing02.Geometry = Geometry.Parse("F1M15,15L1,15 1,1 13,1 15,3z")
        myDrawingGroup.Children.Add(myGeometryDrawing02)
        '------------------------------------------------------------------------
        myGeometryDrawing03 = New GeometryDrawing()
        myGeometryDrawing03.Brush = ColorFromExadecimal("#FF00539C")
        ' Parsed as A=255, R=0x00=0, G=0x53=83, B=0x9C=156.
        myGeometryDrawing03.Geometry = Geometry.Parse("F1M10,2L8,2 8,5 10,5z M14,4L14,14 2,14 2,2 5,2 5,7 11,7 11,2 12,2z")
        myDrawingGroup.Children.Add(myGeometryDrawing03)
        '------------------------------------------------------------------------
        myGeometryDrawing04 = New GeometryDrawing()
        myGeometryDrawing04.Brush = ColorFromExadecimal("#FFF0EFF1")
        myGeometryDrawing04.Geometry = Geometry.Parse("F1M11,2L11,7 5,7 5,2 8,2 8,5 10,5 10,2z")
        myDrawingGroup.Children.Add(myGeometryDrawing04)
        '------------------------------------------------------------------------
        myDrawingBrush = New DrawingBrush()
        myDrawingBrush.Drawing = myDrawingGroup
        '------------------------------------------------------------------------
        myRectangle = New Rectangle()
        myRectangle.Width = 16
        myRectangle.Height = 16
        myRectangle.Fill = myDrawingBrush
        '------------------------------------------------------------------------
        myViewbox = New Viewbox()
        myViewbox.Width = 16
        myViewbox.Height = 16
        myViewbox.Child = myRectangle
        '------------------------------------------------------------------------
        Return myViewbox
    End Function
    '----------------------------------------------
    Public Shared Function IconoArchivoSaveAs() As Viewbox
        ' Same four-layer structure as IconoArchivoSave, with different path strings.
        myDrawingGroup = New DrawingGroup()
        '------------------------------------------------------------------------
        myGeometryDrawing01 = New GeometryDrawing()
        myGeometryDrawing01.Brush = ColorFromExadecimal("#00FFFFFF")
        myGeometryDrawing01.Geometry = Geometry.Parse("F1M16,16L0,16 0,0 16,0z")
        myDrawingGroup.Children.Add(myGeometryDrawing01)
        '------------------------------------------------------------------------
        myGeometryDrawing02 = New GeometryDrawing()
        myGeometryDrawing02.Brush = ColorFromExadecimal("#FFF6F6F6")
        ' This path reaches y = -0.0002, slightly above the frame square. The drawing bounds then
        ' run from -0.0002 to 16 vertically, so the brush maps 16.0002 units onto 16 pixels, a
        ' scale of about 0.99999. The difference cannot be seen.
        myGeometryDrawing02.Geometry = Geometry.Parse("F1M0,-0.000199999999999534L0,10.4218 2.5,13.6668 4,11.7298 4,15.9998 8.414,15.9998 16,15.9998 16,5.9998 14,4.0008 5,4.0008 5,-0.000199999999999534z")
        myDrawingGroup.Children.Add(myGeometryDrawing02)
        '------------------------------------------------------------------------
        myGeometryDrawing03 = New GeometryDrawing()
        myGeometryDrawing03.Brush = ColorFromExadecimal("#FF00539C")
        ' Five subpaths in one geometry, all painted with the same dark-blue brush.
        myGeometryDrawing03.Geometry = Geometry.Parse("F1M2.5,12L4,10 1,10z M4,4L1,4 1,9 4,9z M4,1L1,1 1,2.969 4,2.969z M13,5L13,9 8,9 8,5 5,5 5,15 15,15 15,7z M12,7L10,7 10,5 12,5z")
        myDrawingGroup.Children.Add(myGeometryDrawing03)
        '------------------------------------------------------------------------
        myGeometryDrawing04 = New GeometryDrawing()
        myGeometryDrawing04.Brush = ColorFromExadecimal("#FFF0EFF1")
        myGeometryDrawing04.Geometry = Geometry.Parse("F1M13,5L13,9 8,9 8,5 10,5 10,7 12,7 12,5z")
        myDrawingGroup.Children.Add(myGeometryDrawing04)
        '------------------------------------------------------------------------
        myDrawingBrush = New DrawingBrush()
        myDrawingBrush.Drawing = myDrawingGroup
        '------------------------------------------------------------------------
        myRectangle = New Rectangle()
        myRectangle.Width = 16
        myRectangle.Height = 16
        myRectangle.Fill = myDrawingBrush
        '------------------------------------------------------------------------
        myViewbox = New Viewbox()
        myViewbox.Width = 16
        myViewbox.Height = 16
        myViewbox.Child = myRectangle
        '------------------------------------------------------------------------
        Return myViewbox
    End Function
    '----------------------------------------------
    Public Shared Function IconoArchivoSaveSoap() As Viewbox
        ' The layers built here match IconoArchivoSave path for path and color for color. The two
        ' functions share no code, though, so an edit to one does not carry over to the other.
        myDrawingGroup = New DrawingGroup()
        '------------------------------------------------------------------------
        myGeometryDrawing01 = New GeometryDrawing()
        myGeometryDrawing01.Brush = ColorFromExadecimal("#00FFFFFF")
        myGeometryDrawing01.Geometry = Geometry.Parse("F1M16,16L0,16 0,0 16,0z")
        myDrawingGroup.Children.Add(myGeometryDrawing01)
        '------------------------------------------------------------------------
        myGeometryDrawing02 = New GeometryDrawing()
        myGeometryDrawing02.Brush = ColorFromExadecimal("#FFF6F6F6")
        myGeometryDrawing02.Geometry = Geometry.Parse("F1M15,15L1,15 1,1 13,1 15,3z")
        myDrawingGroup.Children.Add(myGeometryDrawing02)
        '------------------------------------------------------------------------
        myGeometryDrawing03 = New GeometryDrawing()
        myGeometryDrawing03.Brush = ColorFromExadecimal("#FF00539C")
        myGeometryDrawing03.Geometry = Geometry.Parse("F1M10,2L8,2 8,5 10,5z M14,4L14,14 2,14 2,2 5,2 5,7 11,7 11,2 12,2z")
        myDrawingGroup.Children.Add(myGeometryDrawing03)
        '------------------------------------------------------------------------
        myGeometryDrawing04 = New GeometryDrawing()
        myGeometryDrawing04.Brush = ColorFromExadecimal("#FFF0EFF1")
        myGeometryDrawing04.Geometry = Geometry.Parse("F1M11,2L11,7 5,7 5,2 8,2 8,5 10,5 10,2z")
        myDrawingGroup.Children.Add(myGeometryDrawing04)
        '------------------------------------------------------------------------
        myDrawingBrush = New DrawingBrush()
        myDrawingBrush.Drawing = myDrawingGroup
        '------------------------------------------------------------------------
        myRectangle = New Rectangle()
        myRectangle.Width = 16
        myRectangle.Height = 16
        myRectangle.Fill = myDrawingBrush
        '------------------------------------------------------------------------
        myViewbox = New Viewbox()
        myViewbox.Width = 16
        myViewbox.Height = 16
        myViewbox.Child = myRectangle
        '------------------------------------------------------------------------
        Return myViewbox
    End Function
    '----------------------------------------------
    Public Shared Function IconoArchivoOpenSoap() As Viewbox
        ' Four layers. The dark layer and the light layer above it use nearly the same
        ' coordinates, so the light one covers most of the dark one. The dark color stays visible
        ' only where the two shapes differ.
        myDrawingGroup = New DrawingGroup()
        '------------------------------------------------------------------------
        myGeometryDrawing01 = New GeometryDrawing()
        myGeometryDrawing01.Brush = ColorFromExadecimal("#00FFFFFF")
        myGeometryDrawing01.Geometry = Geometry.Parse("F1M16,16L0,16 0,0 16,0z")
        myDrawingGroup.Children.Add(myGeometryDrawing01)
        '------------------------------------------------------------------------
        myGeometryDrawing02 = New GeometryDrawing()
        myGeometryDrawing02.Brush = ColorFromExadecimal("#FFF6F6F6")
        ' The coordinate 0.701000000000001 is a floating-point residue and stays inside the frame.
        ' Each "C" segment adds a cubic Bézier curve with two control points and an end point.
        myGeometryDrawing02.Geometry = Geometry.Parse("F1M2.9648,16C2.0118,16,0.9998,15.299,0.9998,14L0.9998,2C0.9998,0.701000000000001,2.0118,0,2.9638,0L11.0228,0 14.9998,3.553 14.9998,14C14.9718,14.825,14.4068,16,12.9648,16z")
        myDrawingGroup.Children.Add(myGeometryDrawing02)
        '------------------------------------------------------------------------
        myGeometryDrawing03 = New GeometryDrawing()
        myGeometryDrawing03.Brush = ColorFromExadecimal("#FF424242")
        ' Six subpaths share one brush. The last two subpaths overlap, and the Nonzero rule
        ' decides whether their shared area is filled.
        myGeometryDrawing03.Geometry = Geometry.Parse("F1M5.7334,10.6582L4.0264,8.9512 5.7334,7.2442 6.4404,7.9512 5.4404,8.9512 6.4404,9.9512z M9.0134,13.0282L7.0624,13.0282 7.0624,11.0182 9.0134,11.0182z M8.9254,9.9482L7.0214,9.9482 7.0214,4.9962 8.9254,4.9962z M10.3554,7.2932L12.0624,9.0002 10.3554,10.7072 9.6484,10.0002 10.6484,9.0002 9.6484,8.0002z M13.0004,14.0002L3.0004,14.0002 3.0004,2.0002 10.0004,2.0002 10.0004,5.0002 13.0004,5.0002z M10.6404,1.0002L2.9634,1.0002C2.9634,1.0002,2.0004,1.0002,2.0004,2.0002L2.0004,14.0002C2.0004,15.0002,2.9644,15.0002,2.9644,15.0002L12.9644,15.0002C13.9644,15.0002,14.0004,14.0002,14.0004,14.0002L14.0004,4.0002z")
        myDrawingGroup.Children.Add(myGeometryDrawing03)
        '------------------------------------------------------------------------
        myGeometryDrawing04 = New GeometryDrawing()
        myGeometryDrawing04.Brush = ColorFromExadecimal("#FFF0EFF1")
        myGeometryDrawing04.Geometry = Geometry.Parse("F1M10.3555,10.707L9.6485,10 10.6485,9 9.6485,8 10.3555,7.293 12.0625,9z M9.0135,13.028L7.0625,13.028 7.0625,11.018 9.0135,11.018z M7.0215,4.997L8.9255,4.997 8.9255,9.949 7.0215,9.949z M6.4405,9.951L5.7335,10.658 4.0265,8.951 5.7335,7.244 6.4405,7.951 5.4405,8.951z M10.0185,5L10.0185,2 3.0005,2 3.0005,14 13.0005,14 13.0005,5z")
        myDrawingGroup.Children.Add(myGeometryDrawing04)
        '------------------------------------------------------------------------
        myDrawingBrush = New DrawingBrush()
        myDrawingBrush.Drawing = myDrawingGroup
        '------------------------------------------------------------------------
        myRectangle = New Rectangle()
        myRectangle.Width = 16
        myRectangle.Height = 16
        myRectangle.Fill = myDrawingBrush
        '------------------------------------------------------------------------
        myViewbox = New Viewbox()
        myViewbox.Width = 16
        myViewbox.Height = 16
        myViewbox.Child = myRectangle
        '------------------------------------------------------------------------
        Return myViewbox
    End Function
    '----------------------------------------------
    Public Shared Function IconoArchivoImprimir() As Viewbox
        ' Nine layers, more than the five Shared slots. Layers six to nine are held in local
        ' variables. Each GeometryDrawing is added to the group as soon as it is configured, so
        ' where it is stored makes no difference to the result.
        myDrawingGroup = New DrawingGroup()
        '------------------------------------------------------------------------
        myGeometryDrawing01 = New GeometryDrawing()
        myGeometryDrawing01.Brush = ColorFromExadecimal("#00FFFFFF")
        myGeometryDrawing01.Geometry = Geometry.Parse("F1M16,16L0,16 0,0 16,0z")
        myDrawingGroup.Children.Add(myGeometryDrawing01)
        '------------------------------------------------------------------------
        myGeometryDrawing02 = New GeometryDrawing()
        myGeometryDrawing02.Brush = ColorFromExadecimal("#FFF6F6F6")
        ' Two coordinates fall outside the frame: -0.0004 and 16.0006. The bounds become about
        ' 16.001 wide and 16.0004 tall instead of 16 by 16. The brush therefore scales by roughly
        ' 16/16.001 horizontally, which is below a pixel.
        myGeometryDrawing02.Geometry = Geometry.Parse("F1M3.9996,-0.000199999999999534L3.9996,4.0008 1.9996,4.0008 1.9996,6.9998 -0.000399999999999956,6.9998 -0.000399999999999956,13.0008 1.9996,13.0008 1.9996,14.9998 9.9996,14.9998 9.9996,13.0008 11.9996,13.0008 11.9996,9.9998 16.0006,9.9998 16.0006,-0.000199999999999534z")
        myDrawingGroup.Children.Add(myGeometryDrawing02)
        '------------------------------------------------------------------------
        myGeometryDrawing03 = New GeometryDrawing()
        myGeometryDrawing03.Brush = ColorFromExadecimal("#FF414141")
        ' This layer and the next one both use "#FF414141", and ColorFromExadecimal creates a
        ' separate brush for each call. Two brushes with equal color values render identically.
        myGeometryDrawing03.Geometry = Geometry.Parse("F1M5,1L5,4 6,4 6,3 14,3 14,8 12,8 12,9 15,9 15,1z")
        myDrawingGroup.Children.Add(myGeometryDrawing03)
        '------------------------------------------------------------------------
        myGeometryDrawing04 = New GeometryDrawing()
        myGeometryDrawing04.Brush = ColorFromExadecimal("#FF414141")
        myGeometryDrawing04.Geometry = Geometry.Parse("F1M8,8L4,8 4,6 8,6z M8,13L4,13 4,12 8,12z M4,9L5,9 5,10 4,10z M3,10L2,10 2,9 3,9z M9,5L3,5 3,8 1,8 1,12 3,12 3,14 9,14 9,12 11,12 11,8 9,8z")
        myDrawingGroup.Children.Add(myGeometryDrawing04)
        '------------------------------------------------------------------------
        Dim myGeometryDrawing As New GeometryDrawing()
        myGeometryDrawing.Brush = ColorFromExadecimal("#FFF0EFF1")
        myGeometryDrawing.Geometry = Geometry.Parse("F1M2,10L3,10 3,9 2,9z")
        myDrawingGroup.Children.Add(myGeometryDrawing)
        '------------------------------------------------------------------------
        Dim myGeometryDrawing0 As New GeometryDrawing()
        myGeometryDrawing0.Brush = ColorFromExadecimal("#FFF0EFF1")
        myGeometryDrawing0.Geometry = Geometry.Parse("F1M4,10L5.001,10 5.001,9 4,9z")
        myDrawingGroup.Children.Add(myGeometryDrawing0)
        '------------------------------------------------------------------------
        Dim myGeometryDrawing1 As New GeometryDrawing()
        myGeometryDrawing1.Brush = ColorFromExadecimal("#FFF0EFF1")
        myGeometryDrawing1.Geometry = Geometry.Parse("F1M4,13L8.001,13 8.001,12 4,12z")
        myDrawingGroup.Children.Add(myGeometryDrawing1)
        '------------------------------------------------------------------------
        Dim myGeometryDrawing2 As New GeometryDrawing()
        myGeometryDrawing2.Brush = ColorFromExadecimal("#FFF0EFF1")
        myGeometryDrawing2.Geometry = Geometry.Parse("F1M4,8L8,8 8,6 4,6z")
        myDrawingGroup.Children.Add(myGeometryDrawing2)
        '------------------------------------------------------------------------
        Dim myGeometryDrawing3 As New GeometryDrawing()
        myGeometryDrawing3.Brush = ColorFromExadecimal("#FFF0EFF1")
        ' The last light layer. Being added last, it is drawn over both dark layers wherever they
        ' overlap.
        myGeometryDrawing3.Geometry = Geometry.Parse("F1M6,3L6,4 10,4 10,7 12,7 12,8 14,8 14,3z")
        myDrawingGroup.Children.Add(myGeometryDrawing3)
        '------------------------------------------------------------------------
        myDrawingBrush = New DrawingBrush()
        ' Wrapped the same way as the other icons, so this icon with more layers still fills
        ' exactly the same 16×16 area.
        myDrawingBrush.Drawing = myDrawingGroup
        '------------------------------------------------------------------------
        myRectangle = New Rectangle()
        myRectangle.Width = 16
        myRectangle.Height = 16
        myRectangle.Fill = myDrawingBrush
        '------------------------------------------------------------------------
        myViewbox = New Viewbox()
        myViewbox.Width = 16
        myViewbox.Height = 16
        myViewbox.Child = myRectangle
        '------------------------------------------------------------------------
        Return myViewbox
    End Function
    '----------------------------------------------
    Public Shared Function IconoArchivoSendMail() As Viewbox
        ' Seven layers. The first five reuse the Shared slots up to myGeometryDrawing04, and the
        ' last two are locals. They are drawn in the order listed: transparent frame, light layer,
        ' two dark layers, then two light fills on top.
        myDrawingGroup = New DrawingGroup()
        '------------------------------------------------------------------------
        myGeometryDrawing01 = New GeometryDrawing()
        myGeometryDrawing01.Brush = ColorFromExadecimal("#00FFFFFF")
        myGeometryDrawing01.Geometry = Geometry.Parse("F1M16,16L0,16 0,0 16,0z")
        myDrawingGroup.Children.Add(myGeometryDrawing01)
        '------------------------------------------------------------------------
        myGeometryDrawing02 = New GeometryDrawing()
        myGeometryDrawing02.Brush = ColorFromExadecimal("#FFF6F6F6")
        ' Coordinates -0.0004 and 16.0006 widen the drawing bounds slightly past the frame. As
        ' with the printer icon, this changes the rendered scale by less than a pixel.
        myGeometryDrawing02.Geometry = Geometry.Parse("F1M3.0006,-0.000199999999999534L-0.000399999999999956,3.0008 -0.000399999999999956,15.9998 16.0006,15.9998 16.0006,4.0008 8.0006,4.0008 8.0006,3.0008 4.9986,-0.000199999999999534z")
        myDrawingGroup.Children.Add(myGeometryDrawing02)
        '------------------------------------------------------------------------
        myGeometryDrawing03 = New GeometryDrawing()
        myGeometryDrawing03.Brush = ColorFromExadecimal("#FF414141")
        myGeometryDrawing03.Geometry = Geometry.Parse("F1M8,5L8,6 13,6 8,11 6,9 4,9 7,12 9,12 14,7 14,14 2,14 2,9 2,7 2,6.414 1,7.414 1,15 15,15 15,5z")
        myDrawingGroup.Children.Add(myGeometryDrawing03)
        '------------------------------------------------------------------------
        myGeometryDrawing04 = New GeometryDrawing()
        myGeometryDrawing04.Brush = ColorFromExadecimal("#FF414141")
        ' A separate dark geometry with a single closed figure. Keeping it as its own
        ' GeometryDrawing instead of a subpath of the previous layer keeps its fill independent of
        ' the previous layer's winding.
        myGeometryDrawing04.Geometry = Geometry.Parse("F1M7,6L5,4 5,8 3,8 3,4 1,6 1,4 4,1 7,4z")
        myDrawingGroup.Children.Add(myGeometryDrawing04)
        '------------------------------------------------------------------------
        Dim myGeometryDrawing As New GeometryDrawing()
        myGeometryDrawing.Brush = ColorFromExadecimal("#FFF0EFF1")
        myGeometryDrawing.Geometry = Geometry.Parse("F1M9,12L7,12 4,9 2,9 2,14 14,14 14,7z")
        myDrawingGroup.Children.Add(myGeometryDrawing)
        '------------------------------------------------------------------------
        Dim myGeometryDrawing0 As New GeometryDrawing()
        myGeometryDrawing0.Brush = ColorFromExadecimal("#FFF0EFF1")
        ' The coordinate 8.414 appears in this path and 6.414 in a dark path above. Light fills
        ' reuse edge positions of the dark layer so that they fit inside its outline.
        myGeometryDrawing0.Geometry = Geometry.Parse("F1M8,6L8,8.414 6,6.414 6,9 8,11 13,6z")
        myDrawingGroup.Children.Add(myGeometryDrawing0)
        '------------------------------------------------------------------------
        myDrawingBrush = New DrawingBrush()
        myDrawingBrush.Drawing = myDrawingGroup
        '------------------------------------------------------------------------
        myRectangle = New Rectangle()
        myRectangle.Width = 16
        myRectangle.Height = 16
        myRectangle.Fill = myDrawingBrush
        '------------------------------------------------------------------------
        myViewbox = New Viewbox()
        myViewbox.Width = 16
        myViewbox.Height = 16
        myViewbox.Child = myRectangle
        '------------------------------------------------------------------------
        Return myViewbox
    End Function
    '----------------------------------------------
    Private Shared Function ColorFromExadecimal(paramColorExadecimal As String) As Brush
        ' Only one leading "#" is removed. After that, the string must hold plain hex digits. A
        ' null argument fails here because StartsWith is called on it.
        If (paramColorExadecimal.StartsWith("#"C)) Then paramColorExadecimal = paramColorExadecimal.Remove(0, 1)
        ' A six-digit "RRGGBB" is treated as fully opaque by prefixing "FF". For example,
        ' "#C27D1A" becomes "FFC27D1A". Any length other than 6 is passed through unchanged.
        If (paramColorExadecimal.Length = 6) Then paramColorExadecimal = "FF" & paramColorExadecimal
        '-------------------------------------------------------------------------------------------
        Dim a As String = paramColorExadecimal.Substring(0, 2)
        Dim r As String = paramColorExadecimal.Substring(2, 2)
        Dim g As String = paramColorExadecimal.Substring(4, 2)
        Dim b As String = paramColorExadecimal.Substring(6, 2)
        '-------------------------------------------------------------------------------------------
        Dim iA As Integer = Convert.ToInt32(a, 16)
        Dim iR As Integer = Convert.ToInt32(r, 16)
        Dim iG As Integer = Convert.ToInt32(g, 16)
        Dim iB As Integer = Convert.ToInt32(b, 16)
        ' Two hex digits never exceed 255, so CByte cannot overflow here. Each call returns a new
        ' SolidColorBrush, and no two layers share a brush object.
        Return New SolidColorBrush(System.Windows.Media.Color.FromArgb(CByte(iA), CByte(iR), CByte(iG), CByte(iB)))
    End Function
End Class
