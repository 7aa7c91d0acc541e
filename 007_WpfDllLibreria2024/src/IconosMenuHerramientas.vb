' Builds three 16×16 WPF icons from vector path data and returns each one as a Viewbox holding a
' Rectangle filled with a DrawingBrush. Each public factory first replaces the shared fields with
' new objects. It then stacks GeometryDrawings into a DrawingGroup in paint order: a transparent
' 16×16 frame, a light silhouette, a dark outline layer, and a light inner-fill layer. Finally it
' chains the group through brush, rectangle and viewbox. Colours come from hex strings parsed by
' ColorFromExadecimal. The shared fields carry state only within a single call and hold the
' objects of the most recent call until the next one.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Imports System.Windows.Shapes


Public Class IconosMenuHerramientas

    ''' <summary>
    ''' Accepts "#AARRGGBB", "AARRGGBB", "#RRGGBB" or "RRGGBB". For example, "#FF424242" loses its
    ''' '#', then splits into FF, 42, 42, 42, giving alpha 255 and red, green and blue 66 each.
    ''' "#00FFFFFF" yields alpha 0, fully transparent white. A string of any other length that is
    ''' shorter than eight characters makes Substring throw ArgumentOutOfRangeException, and non-hex
    ''' characters make Convert.ToInt32 throw FormatException.
    ''' </summary>
    Private Shared Function ColorFromExadecimal(paramColorExadecimal As String) As Brush
        ' Only a single leading '#' is removed, so "##FF0000" keeps one '#' and then fails to
        ' parse.
        If paramColorExadecimal.StartsWith("#"c) Then paramColorExadecimal = paramColorExadecimal.Remove(0, 1)
        ' Only exactly six digits are treated as RGB and given the opaque alpha FF; eight digits
        ' are used as ARGB unchanged.
        If paramColorExadecimal.Length = 6 Then
            paramColorExadecimal = "FF" & paramColorExadecimal
        End If

        Dim a As String = paramColorExadecimal.Substring(0, 2)
        Dim r As String = paramColorExadecimal.Substring(2, 2)
        Dim g As String = paramColorExadecimal.Substring(4, 2)
        Dim b As String = paramColorExadecimal.Substring(6, 2)

        ' Two hex digits parse to at most 255, so the later CByte conversions cannot overflow.
        Dim iA As Integer = Convert.ToInt32(a, 16)
        Dim iR As Integer = Convert.ToInt32(r, 16)
        Dim iG As Integer = Convert.ToInt32(g, 16)
        Dim iB As Integer = Convert.ToInt32(b, 16)

        ' Color.FromArgb takes alpha first, matching the AARRGGBB order of the string.
        Return New SolidColorBrush(Color.FromArgb(CByte(iA), CByte(iR), CByte(iG), CByte(iB)))
    End Function


    '#####################################################################################################
    '#####################################################################################################
    'propiedades compartida para los iconos

    Private Shared myDrawingGroup As New System.Windows.Media.DrawingGroup
    ''' <summary>
    ''' Numbered to match paint layers; children added later to a DrawingGroup are drawn on top of
    ''' earlier ones.
    ''' </summary>
    Private Shared myGeometryDrawing01 As New System.Windows.Media.GeometryDrawing
    Private Shared myGeometryDrawing02 As New System.Windows.Media.GeometryDrawing
    Private Shared myGeometryDrawing03 As New System.Windows.Media.GeometryDrawing
    Private Shared myGeometryDrawing04 As New System.Windows.Media.GeometryDrawing
    Private Shared myGeometryDrawing05 As New System.Windows.Media.GeometryDrawing

    ''' <summary>
    ''' Brush, rectangle and viewbox form the chain that turns the drawing into a UI element; each
    ''' factory rebuilds all three.
    ''' </summary>
    Private Shared myDrawingBrush As New System.Windows.Media.DrawingBrush
    Private Shared myRectangle As New System.Windows.Shapes.Rectangle
    Private Shared myViewbox As New System.Windows.Controls.Viewbox


    ''' <summary>
    ''' Draws a chamfered upright body with a dark frame, a 5×2 bar near the top and a grid of 1×1
    ''' squares plus one 1×3 bar below it.
    ''' </summary>
    Public Shared Function IconoHerramientasCalculadora() As Viewbox

        ' New instances are needed because an element can have only one visual parent. Reusing the
        ' Rectangle or Viewbox from an earlier call would re-parent them and alter an icon that is
        ' already displayed.
        myDrawingGroup = New System.Windows.Media.DrawingGroup
        myGeometryDrawing01 = New System.Windows.Media.GeometryDrawing
        myGeometryDrawing02 = New System.Windows.Media.GeometryDrawing
        myGeometryDrawing03 = New System.Windows.Media.GeometryDrawing
        myGeometryDrawing04 = New System.Windows.Media.GeometryDrawing
        myDrawingBrush = New System.Windows.Media.DrawingBrush
        myRectangle = New System.Windows.Shapes.Rectangle
        myViewbox = New System.Windows.Controls.Viewbox

        myGeometryDrawing01 = New System.Windows.Media.GeometryDrawing
        ' The fully transparent 16×16 square fixes the drawing's bounds to 0..16. The DrawingBrush
        ' stretches those bounds to the rectangle, so without this square the bounds would shrink
        ' to the visible shapes and the artwork would shift and scale off the 16-unit grid.
        myGeometryDrawing01.Brush = ColorFromExadecimal("#00FFFFFF")
        Dim geometry01 As System.Windows.Media.Geometry = System.Windows.Media.Geometry.Parse("F1M16,16L0,16 0,0 16,0z")
        myGeometryDrawing01.Geometry = geometry01
        myDrawingGroup.Children.Add(myGeometryDrawing01)

        myGeometryDrawing02 = New System.Windows.Media.GeometryDrawing
        ' Light silhouette spanning x 3..14 with chamfered corners, painted under the dark layer.
        myGeometryDrawing02.Brush = ColorFromExadecimal("#FFF6F6F6")
        Dim geometry02 As System.Windows.Media.Geometry = System.Windows.Media.Geometry.Parse("F1M4.5855,-0.000199999999999534L2.9995,1.5858 2.9995,14.4138 4.5855,15.9998 12.4135,15.9998 14.0005,14.4138 14.0005,1.5858 12.4135,-0.000199999999999534z")
        myGeometryDrawing02.Geometry = geometry02
        myDrawingGroup.Children.Add(myGeometryDrawing02)

        myGeometryDrawing03 = New System.Windows.Media.GeometryDrawing
        myGeometryDrawing03.Brush = ColorFromExadecimal("#FF424242")
        ' F1 selects the nonzero fill rule. Each subpath is either a 1×1 square, the 5×2 bar at y
        ' 3..5, the 1×3 bar at x 10..11, or the inner and outer frame edges.
        Dim geometry03 As System.Windows.Media.Geometry = System.Windows.Media.Geometry.Parse("F1M8,7L9,7 9,6 8,6z M10,9L11,9 11,8 10,8z M12,2.414L11.586,2 5.414,2 5,2.414 5,13.586 5.414,14 11.586,14 12,13.586z M13,2L13,14 12,15 5,15 4,14 4,2 5,1 12,1z M10,7L11,7 11,6 10,6z M8,9L9,9 9,8 8,8z M6,5L11,5 11,3 6,3z M10,13L11,13 11,10 10,10z M6,9L7,9 7,8 6,8z M6,11L7,11 7,10 6,10z M6,13L7,13 7,12 6,12z M8,13L9,13 9,12 8,12z M8,11L9,11 9,10 8,10z M6,6L7,6 7,7 6,7z")
        myGeometryDrawing03.Geometry = geometry03
        myDrawingGroup.Children.Add(myGeometryDrawing03)

        myGeometryDrawing04 = New System.Windows.Media.GeometryDrawing
        ' This light layer is painted over the dark one, but its key subpaths are traced in the
        ' direction opposite to its inner-face subpath. For example, "M11,5L6,5 6,3 11,3" runs the
        ' other way from "M11.586,2L5.414,2 5,2.414". Under the nonzero rule their windings cancel
        ' to zero, so the keys stay holes and the dark squares show through.
        myGeometryDrawing04.Brush = ColorFromExadecimal("#FFF0EFF1")
        Dim geometry04 As System.Windows.Media.Geometry = System.Windows.Media.Geometry.Parse("F1M11,5L6,5 6,3 11,3z M11,7L10,7 10,6 11,6z M11,9L10,9 10,8 11,8z M11,13L10,13 10,10 11,10z M9,7L8,7 8,6 9,6z M9,9L8,9 8,8 9,8z M9,11L8,11 8,10 9,10z M9,13L8,13 8,12 9,12z M7,7L6,7 6,6 7,6z M7,9L6,9 6,8 7,8z M7,11L6,11 6,10 7,10z M7,13L6,13 6,12 7,12z M11.586,2L5.414,2 5,2.414 5,13.586 5.414,14 11.586,14 12,13.586 12,2.414z")
        myGeometryDrawing04.Geometry = geometry04
        myDrawingGroup.Children.Add(myGeometryDrawing04)

        myDrawingBrush.Drawing = myDrawingGroup
        myRectangle.Width = 16
        myRectangle.Height = 16
        myRectangle.Fill = myDrawingBrush
        ' The Viewbox matches the 16×16 rectangle, so the icon renders at scale 1. A different
        ' Viewbox size scales the whole icon uniformly rather than cropping it.
        myViewbox.Width = 16
        myViewbox.Height = 16
        myViewbox.Child = myRectangle

        ' The caller receives the only Viewbox built by this call; the shared fields keep
        ' referring to it until the next factory call replaces them.
        Return myViewbox
    End Function


    ''' <summary>
    ''' Draws a 9×11 page outline with a 5×2 bar near its top and a column of 1-unit notches along
    ''' the left edge.
    ''' </summary>
    Public Shared Function IconoHerramientasNotePad() As Viewbox

        ' Same reset as in the first factory, for the same single-parent reason.
        myDrawingGroup = New System.Windows.Media.DrawingGroup
        myGeometryDrawing01 = New System.Windows.Media.GeometryDrawing
        myGeometryDrawing02 = New System.Windows.Media.GeometryDrawing
        myGeometryDrawing03 = New System.Windows.Media.GeometryDrawing
        myGeometryDrawing04 = New System.Windows.Media.GeometryDrawing
        myDrawingBrush = New System.Windows.Media.DrawingBrush
        myRectangle = New System.Windows.Shapes.Rectangle
        myViewbox = New System.Windows.Controls.Viewbox

        myGeometryDrawing01 = New System.Windows.Media.GeometryDrawing
        myGeometryDrawing01.Brush = ColorFromExadecimal("#00FFFFFF")
        Dim geometry01 As System.Windows.Media.Geometry = System.Windows.Media.Geometry.Parse("F1M16,16L0,16 0,0 16,0z")
        myGeometryDrawing01.Geometry = geometry01
        myDrawingGroup.Children.Add(myGeometryDrawing01)

        myGeometryDrawing02 = New System.Windows.Media.GeometryDrawing
        myGeometryDrawing02.Brush = ColorFromExadecimal("#FFF6F6F6")
        ' Light silhouette covering x 1..15 and y 0..15, one unit inside the 16×16 frame on the
        ' left, right and bottom.
        Dim geometry02 As System.Windows.Media.Geometry = System.Windows.Media.Geometry.Parse("F1M1,15L15,15 15,0 1,0z")
        myGeometryDrawing02.Geometry = geometry02
        myDrawingGroup.Children.Add(myGeometryDrawing02)

        myGeometryDrawing03 = New System.Windows.Media.GeometryDrawing
        myGeometryDrawing03.Brush = ColorFromExadecimal("#FF424242")
        ' The third subpath steps between x 2 and x 3 on every unit from y 1 to y 13, producing
        ' the notched left edge. The inner rectangle 4..13 × 2..13 lies inside the outer outline,
        ' leaving a dark frame around it.
        Dim geometry03 As System.Windows.Media.Geometry = System.Windows.Media.Geometry.Parse("F1M11,4L11,5 11,6 6,6 6,5 6,4z M13,13L4,13 4,2 13,2z M2,1L2,2 3,2 3,3 2,3 2,4 3,4 3,5 2,5 2,6 3,6 3,7 2,7 2,8 3,8 3,9 2,9 2,10 3,10 3,11 2,11 2,12 3,12 3,13 2,13 2,14 14,14 14,1z")
        myGeometryDrawing03.Geometry = geometry03
        myDrawingGroup.Children.Add(myGeometryDrawing03)

        myGeometryDrawing04 = New System.Windows.Media.GeometryDrawing
        myGeometryDrawing04.Brush = ColorFromExadecimal("#FFEFEFF0")
        ' The bar "M11,5…11,4z" winds opposite to the rectangle "M4,13…4,2z", so under the nonzero
        ' rule the bar stays unpainted and the dark bar from the previous layer remains visible on
        ' the light page.
        Dim geometry04 As System.Windows.Media.Geometry = System.Windows.Media.Geometry.Parse("F1M11,5L11,6 6,6 6,5 6,4 11,4z M4,13L13,13 13,2 4,2z")
        myGeometryDrawing04.Geometry = geometry04
        myDrawingGroup.Children.Add(myGeometryDrawing04)

        myDrawingBrush.Drawing = myDrawingGroup
        myRectangle.Width = 16
        myRectangle.Height = 16
        myRectangle.Fill = myDrawingBrush
        myViewbox.Width = 16
        myViewbox.Height = 16
        myViewbox.Child = myRectangle

        Return myViewbox
    End Function


    ''' <summary>
    ''' Draws a circle of radius 7 centred on (8,8) with curved interior lines, plus a small square
    ''' and a vertical bar at x 1..2 in the lower left.
    ''' </summary>
    Public Shared Function IconoHerramientasNavegador() As Viewbox

        ' Same reset as in the other factories, so each returned Viewbox is independent.
        myDrawingGroup = New System.Windows.Media.DrawingGroup
        myGeometryDrawing01 = New System.Windows.Media.GeometryDrawing
        myGeometryDrawing02 = New System.Windows.Media.GeometryDrawing
        myGeometryDrawing03 = New System.Windows.Media.GeometryDrawing
        myGeometryDrawing04 = New System.Windows.Media.GeometryDrawing
        myDrawingBrush = New System.Windows.Media.DrawingBrush
        myRectangle = New System.Windows.Shapes.Rectangle
        myViewbox = New System.Windows.Controls.Viewbox

        myGeometryDrawing01 = New System.Windows.Media.GeometryDrawing
        myGeometryDrawing01.Brush = ColorFromExadecimal("#00FFFFFF")
        Dim geometry01 As System.Windows.Media.Geometry = System.Windows.Media.Geometry.Parse("F1M16,16L0,16 0,0 16,0z")
        myGeometryDrawing01.Geometry = geometry01
        myDrawingGroup.Children.Add(myGeometryDrawing01)

        myGeometryDrawing02 = New System.Windows.Media.GeometryDrawing
        myGeometryDrawing02.Brush = ColorFromExadecimal("#FFF6F6F6")
        ' Light silhouette: a radius-8 circle around (8,8) whose lower-left quarter is replaced by
        ' straight edges down to (0,16), leaving room for the square and bar drawn at x 1..2.
        Dim geometry02 As System.Windows.Media.Geometry = System.Windows.Media.Geometry.Parse("F1M16,8C16,12.418 12.418,16 8,16 6.107,16 4.37,15.339 3,14.239L3,16 0,16 0,8C0,3.582 3.582,0 8,0 12.418,0 16,3.582 16,8")
        myGeometryDrawing02.Geometry = geometry02
        myDrawingGroup.Children.Add(myGeometryDrawing02)

        myGeometryDrawing03 = New System.Windows.Media.GeometryDrawing
        myGeometryDrawing03.Brush = ColorFromExadecimal("#FF424242")
        ' The dark layer holds the circle outline ending at (3,12.88) and (3,8.635) rather than
        ' closing on the left, the curved segments between the interior lines, the 1×1 square at y
        ' 9..10, and the bar at y 11..15.
        Dim geometry03 As System.Windows.Media.Geometry = System.Windows.Media.Geometry.Parse("F1M2,9L1,9 1,10 2,10z M13.75,8C13.75,7.195 13.584,6.43 13.285,5.735 12.463,6.03 11.695,6.225 10.969,6.338 11.01,6.712 11.041,7.094 11.045,7.494 11.051,8.043 10.994,8.625 10.884,9.237 11.76,9.096 12.693,8.826 13.731,8.374 13.739,8.25 13.75,8.126 13.75,8 M13.508,9.647C12.467,10.039 11.516,10.267 10.622,10.382 10.351,11.36 9.93,12.429 9.384,13.575 11.357,13.087 12.93,11.584 13.508,9.647 M9.451,10.485C9.097,10.503 8.745,10.513 8.397,10.513 8.263,10.513 8.129,10.513 7.994,10.511 7.435,10.505 6.892,10.471 6.368,10.419 6.608,11.5 6.993,12.608 7.496,13.725 7.662,13.739 7.83,13.75 8,13.75 8.033,13.75 8.065,13.746 8.099,13.745 8.692,12.562 9.146,11.477 9.451,10.485 M8.006,9.421C8.588,9.424 9.162,9.416 9.746,9.375 9.887,8.708 9.961,8.083 9.955,7.506 9.951,7.145 9.923,6.798 9.885,6.459 9.38,6.498 8.886,6.513 8.397,6.513 8.263,6.513 8.129,6.512 7.994,6.511 7.343,6.504 6.715,6.459 6.112,6.391 6.076,6.75 6.049,7.119 6.045,7.506 6.039,8.089 6.084,8.688 6.168,9.298 6.758,9.367 7.37,9.414 8.006,9.421 M5.917,2.645C4.846,3.062 3.93,3.788 3.282,4.718 3.86,4.88 4.493,5.033 5.185,5.153 5.361,4.2 5.627,3.368 5.917,2.645 M6.267,5.31C6.825,5.374 7.406,5.415 8.006,5.421 8.576,5.426 9.138,5.421 9.709,5.382 9.432,4.12 8.956,3.086 8.488,2.274 8.327,2.261 8.165,2.25 8,2.25 7.751,2.25 7.508,2.271 7.268,2.302 6.885,3.096 6.5,4.095 6.267,5.31 M9.881,2.571C10.247,3.337 10.584,4.225 10.798,5.256 11.415,5.16 12.063,4.996 12.749,4.76 12.06,3.751 11.057,2.979 9.881,2.571 M15,8C15,11.635 12.23,14.621 8.685,14.966 8.46,14.987 8.231,15 8,15 7.797,15 7.598,14.988 7.399,14.97 7.222,14.954 7.047,14.93 6.873,14.901 6.866,14.9 6.859,14.899 6.853,14.898 5.351,14.649 4.016,13.921 3,12.88L3,10.824C3.7,12.061 4.839,13.014 6.212,13.463 5.772,12.386 5.437,11.316 5.23,10.27 4.405,10.137 3.676,9.956 3,9.766L3,8.635C3.611,8.818 4.294,8.993 5.054,9.131 4.989,8.577 4.949,8.029 4.955,7.494 4.96,7.057 4.99,6.642 5.032,6.236 4.181,6.091 3.418,5.899 2.732,5.698 2.424,6.403 2.25,7.181 2.25,8L1,8C1,4.134 4.134,1 8,1 11.786,1 14.862,4.008 14.988,7.764 14.99,7.843 15,7.92 15,8 M1,11L2,11 2,15 1,15z")
        myGeometryDrawing03.Geometry = geometry03
        myDrawingGroup.Children.Add(myGeometryDrawing03)

        myGeometryDrawing04 = New System.Windows.Media.GeometryDrawing
        myGeometryDrawing04.Brush = ColorFromExadecimal("#FFF0EFF1")
        ' These light subpaths repeat the curved cells of the dark layer, with coordinates
        ' differing by fractions of a thousandth of a unit. Painted on top, they fill the cells in
        ' the lighter colour and leave only the dark lines and rim visible.
        Dim geometry04 As System.Windows.Media.Geometry = System.Windows.Media.Geometry.Parse("F1M3,8.6348C3.611,8.8178 4.294,8.9928 5.054,9.1308 4.989,8.5768 4.949,8.0298 4.955,7.4938 4.96,7.0568 4.99,6.6418 5.032,6.2368 4.181,6.0908 3.418,5.8998 2.732,5.6978 2.424,6.4038 2.25,7.1808 2.25,7.9998L3,7.9998z M5.23,10.2698C4.405,10.1368,3.676,9.9558,3,9.7658L3,10.8238C3.7,12.0608 4.839,13.0138 6.212,13.4628 5.772,12.3858 5.437,11.3168 5.23,10.2698 M13.508,9.6478C12.467,10.0388 11.516,10.2668 10.622,10.3818 10.351,11.3608 9.93,12.4288 9.384,13.5748 11.357,13.0868 12.93,11.5838 13.508,9.6478 M3.282,4.7178C3.86,4.8808 4.493,5.0328 5.185,5.1538 5.361,4.1998 5.627,3.3678 5.917,2.6448 4.846,3.0628 3.93,3.7878 3.282,4.7178 M7.268,2.3018C6.885,3.0958 6.5,4.0948 6.267,5.3098 6.825,5.3738 7.406,5.4148 8.006,5.4208 8.576,5.4258 9.138,5.4208 9.709,5.3818 9.432,4.1198 8.956,3.0858 8.488,2.2748 8.327,2.2608 8.165,2.2498 8,2.2498 7.751,2.2498 7.508,2.2708 7.268,2.3018 M9.746,9.3748C9.887,8.7078 9.961,8.0828 9.955,7.5058 9.951,7.1448 9.923,6.7988 9.885,6.4598 9.38,6.4978 8.886,6.5128 8.397,6.5128 8.263,6.5128 8.129,6.5118 7.994,6.5108 7.343,6.5038 6.715,6.4588 6.112,6.3908 6.076,6.7508 6.049,7.1188 6.045,7.5058 6.039,8.0888 6.084,8.6888 6.168,9.2978 6.758,9.3668 7.37,9.4138 8.006,9.4208 8.588,9.4238 9.162,9.4158 9.746,9.3748 M8.099,13.7448C8.692,12.5628 9.146,11.4768 9.451,10.4858 9.097,10.5028 8.745,10.5128 8.397,10.5128 8.263,10.5128 8.129,10.5128 7.994,10.5108 7.435,10.5048 6.892,10.4708 6.368,10.4188 6.608,11.4998 6.993,12.6088 7.496,13.7248 7.662,13.7398 7.83,13.7498 8,13.7498 8.033,13.7498 8.065,13.7458 8.099,13.7448 M9.881,2.5718C10.247,3.3368 10.584,4.2248 10.798,5.2558 11.415,5.1598 12.063,4.9958 12.749,4.7598 12.06,3.7508 11.057,2.9788 9.881,2.5718 M10.969,6.3388C11.695,6.2248 12.463,6.0308 13.285,5.7348 13.584,6.4298 13.75,7.1958 13.75,7.9998 13.75,8.1258 13.739,8.2498 13.731,8.3738 12.693,8.8258 11.76,9.0958 10.884,9.2378 10.994,8.6248 11.051,8.0428 11.045,7.4938 11.041,7.0938 11.01,6.7118 10.969,6.3388")
        myGeometryDrawing04.Geometry = geometry04
        myDrawingGroup.Children.Add(myGeometryDrawing04)

        ' From here the assembly is identical to the other factories: a 16×16 rectangle filled by
        ' the brush, inside a 16×16 Viewbox.
        myDrawingBrush.Drawing = myDrawingGroup
        myRectangle.Width = 16
        myRectangle.Height = 16
        myRectangle.Fill = myDrawingBrush
        myViewbox.Width = 16
        myViewbox.Height = 16
        myViewbox.Child = myRectangle

        Return myViewbox
    End Function

End Class
