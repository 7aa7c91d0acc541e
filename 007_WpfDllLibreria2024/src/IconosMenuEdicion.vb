' Builds 16-by-16 vector icons for edit-menu commands as WPF elements, with each public shared
' function returning a new Viewbox that a caller can place in a menu item or button. Most
' functions stack filled geometries in a DrawingGroup, paint that group through a DrawingBrush
' onto a 16-by-16 Rectangle, and wrap the Rectangle in a Viewbox. The two selection icons instead
' stack Path shapes inside nested Canvas panels. The shared fields are reassigned by each function
' before use, so they hold only the objects of the latest icon built and no call order is
' required. Colors come either from Color.FromArgb directly or from the private hex parser
' ColorFromExadecimal.
Imports System.Windows.Controls
Imports System.Windows.Media
Imports System.Windows.Shapes

''' <summary>
''' Holds only shared members, so callers use it without an instance, for example by calling
''' IconoEdicionCopiar() and attaching the returned Viewbox to their own control. A returned Viewbox
''' is a visual element and can have only one parent. To show the same icon in two places, call the
''' function twice instead of reusing one result.
''' </summary>
Public Class IconosMenuEdicion

#Region "PARAMETROS TECLAS"

#Region "ICONOS EDICION"

    ''' <summary>
    ''' Scratch objects for the DrawingGroup-based icons: the group collects the layered
    ''' GeometryDrawing items and the DrawingBrush renders that group. Every icon function assigns
    ''' new instances before use, so whatever one call leaves here is replaced by the next call and
    ''' never appears in another icon.
    ''' </summary>
    Private Shared myDrawingGroup As New DrawingGroup
    ''' <summary>
    ''' The four numbered slots cover the first four layers of an icon; functions that need a fifth
    ''' or later layer declare local GeometryDrawing variables instead.
    ''' </summary>
    Private Shared myGeometryDrawing01 As New GeometryDrawing
    Private Shared myGeometryDrawing02 As New GeometryDrawing
    Private Shared myGeometryDrawing03 As New GeometryDrawing
    Private Shared myGeometryDrawing04 As New GeometryDrawing
    Private Shared myDrawingBrush As New DrawingBrush

    ''' <summary>
    ''' The Rectangle is the surface the DrawingBrush paints, and the Viewbox is the element handed
    ''' back to the caller; IconoEdicionSeleccionarTodo and IconoEdicionNoSeleccionarNada reuse only
    ''' the Viewbox field.
    ''' </summary>
    Private Shared myRectangle As New Rectangle
    Private Shared myViewbox As New Viewbox

#End Region 'ICONOS EDICION

#End Region 'PARAMETROS TECLAS

#Region "   METODOS..."

    ''' <summary>
    ''' Turns hex color text into a SolidColorBrush. It accepts an optional leading '#' and either
    ''' six digits (RRGGBB, made opaque) or eight digits (AARRGGBB). For example "#1A2B3C" loses its
    ''' '#', becomes "FF1A2B3C", and yields alpha 255, red 26, green 43, blue 60. Digits past the
    ''' eighth are ignored. Fewer than eight characters after padding make Substring throw, a
    ''' non-hex pair makes Convert.ToInt32 throw, and Nothing fails on the StartsWith call.
    ''' </summary>
    Private Shared Function ColorFromExadecimal(paramColorExadecimal As String) As Brush

        ' Only one leading '#' is removed; a '#' later within the first eight characters stays in
        ' the text and makes hex conversion throw.
        If paramColorExadecimal.StartsWith("#"c) Then
            paramColorExadecimal = paramColorExadecimal.Remove(0, 1)
        End If

        ' Only exactly six digits get the opaque "FF" alpha prefix; a three-digit short form is
        ' not expanded, so Substring throws when it reads past the end.
        If paramColorExadecimal.Length = 6 Then
            paramColorExadecimal = "FF" & paramColorExadecimal
        End If

        ' The text is read as four two-character pairs in alpha, red, green, blue order, so
        ' position alone decides each channel: "80FF0000" gives alpha 128 (about half opaque) with
        ' full red.
        Dim a As String = paramColorExadecimal.Substring(0, 2)
        Dim r As String = paramColorExadecimal.Substring(2, 2)
        Dim g As String = paramColorExadecimal.Substring(4, 2)
        Dim b As String = paramColorExadecimal.Substring(6, 2)

        ' Base-16 parsing accepts upper- or lower-case digits, and two hex digits range from 0 to
        ' 255, so the CByte conversions below cannot overflow.
        Dim aValue As Integer = Convert.ToInt32(a, 16)
        Dim rValue As Integer = Convert.ToInt32(r, 16)
        Dim gValue As Integer = Convert.ToInt32(g, 16)
        Dim bValue As Integer = Convert.ToInt32(b, 16)

        ' Color.FromArgb takes alpha first, which matches the order in which the pairs were read.
        Return New SolidColorBrush(Color.FromArgb(CByte(aValue), CByte(rValue), CByte(gValue), CByte(bValue)))

    End Function

#End Region '   METODOS...

#Region "ICONOS DEL MENU PARA LIGAR EVENTOS: HOME, EDICION, COMPLEMENTOS Y INSERTAR"

    ''' <summary>
    ''' Builds a three-layer icon: a fully transparent 16-by-16 square, a light (246, 246, 246)
    ''' shape, and an opaque (0, 83, 156) shape. Each layer is painted over the previous one in the
    ''' order it is added to the group.
    ''' </summary>
    Public Shared Function IconoEdicionDeshacer() As Viewbox

        ' Fresh instances replace whatever the previous icon call left in the shared fields.
        ' Otherwise the new layers would be appended to the group that an earlier returned icon
        ' still draws, merging two icons into one drawing.
        myDrawingGroup = New DrawingGroup
        myGeometryDrawing01 = New GeometryDrawing
        myGeometryDrawing02 = New GeometryDrawing
        myGeometryDrawing03 = New GeometryDrawing
        myGeometryDrawing04 = New GeometryDrawing
        ' A new brush per call means that assigning Drawing below cannot change the picture shown
        ' by an icon returned earlier.
        myDrawingBrush = New DrawingBrush

        ' A new Rectangle and Viewbox are needed on every call because a WPF element can belong to
        ' only one parent, and the earlier Viewbox still holds its Rectangle.
        myRectangle = New Rectangle
        myViewbox = New Viewbox

        ' The transparent square (alpha 0) draws nothing visible, but it makes the group's bounds
        ' exactly 0 to 16 on both axes. As a result, the DrawingBrush maps the full 16-unit grid
        ' onto the Rectangle instead of stretching only the visible shapes to fill it.
        myGeometryDrawing01 = New GeometryDrawing()
        myGeometryDrawing01.Brush = New SolidColorBrush(Color.FromArgb(0, 255, 255, 255))
        ' In WPF path syntax, F1 selects the Nonzero fill rule, M moves, L draws straight lines,
        ' and z closes the figure; this path traces the corners (16, 16), (0, 16), (0, 0) and (16,
        ' 0).
        myGeometryDrawing01.Geometry = Geometry.Parse("F1M16,16L0,16 0,0 16,0z")
        myDrawingGroup.Children.Add(myGeometryDrawing01)
        myGeometryDrawing02 = New GeometryDrawing()
        ' The light layer goes in before the colored one because Children order is paint order,
        ' and each later drawing covers the earlier ones where they overlap.
        myGeometryDrawing02.Brush = New SolidColorBrush(Color.FromArgb(255, 246, 246, 246))
        myGeometryDrawing02.Geometry = Geometry.Parse("F1M14.8877,5.9717C14.8967,7.5607,14.2837,9.0537,13.1597,10.1757L7.3357,15.9997 7.0937,15.9997 4.3867,13.2927 10.3317,7.3477C10.6967,6.9837 10.8967,6.4987 10.8967,5.9847 10.8967,5.4697 10.6967,4.9847 10.3317,4.6207 9.9637,4.2527 9.4937,4.0377 8.9997,4.0107L8.9997,7.9997 0.999700000000001,7.9997 0.999700000000001,-0.000300000000000189 4.9997,-0.000300000000000189 4.9997,1.4737C6.0807,0.5217 7.4557,0.00170000000000048 8.9127,0.00170000000000048 10.4977,0.00170000000000048 11.9867,0.6177 13.1047,1.7367 14.2457,2.8777 14.8787,4.3817 14.8877,5.9717")
        myDrawingGroup.Children.Add(myGeometryDrawing02)
        myGeometryDrawing03 = New GeometryDrawing()
        ' Added last, this colored layer covers the overlapping parts of the light layer beneath
        ' it.
        myGeometryDrawing03.Brush = New SolidColorBrush(Color.FromArgb(255, 0, 83, 156))
        myGeometryDrawing03.Geometry = Geometry.Parse("F1M12.4531,9.4688L7.2151,14.7068 5.8011,13.2928 11.0391,8.0548C11.5921,7.5018 11.8961,6.7658 11.8961,5.9848 11.8961,5.2018 11.5921,4.4668 11.0391,3.9138 9.8411,2.7158 7.9831,2.7158 6.8421,3.8578L5.7001,4.9998 8.0001,4.9998 8.0001,6.9998 2.0001,6.9998 2.0001,0.9998 4.0001,0.9998 4.0001,3.8718 5.4281,2.4438C7.3491,0.521800000000001 10.4751,0.520799999999999 12.3971,2.4438 14.3751,4.4208 14.3751,7.5478 12.4531,9.4688")
        myDrawingGroup.Children.Add(myGeometryDrawing03)
        ' The brush renders the whole group, and by default the group's 16-by-16 bounds are
        ' stretched to fill whatever area the brush paints.
        myDrawingBrush.Drawing = myDrawingGroup
        ' Width and Height match the 16-unit drawing grid, so one geometry unit maps to one
        ' device-independent pixel before the Viewbox scales anything.
        myRectangle.Width = 16
        myRectangle.Height = 16
        myRectangle.Fill = myDrawingBrush
        ' The Viewbox scales its child uniformly to its own size, so a caller who sets a larger
        ' Width and Height on the returned Viewbox enlarges the icon without any geometry being
        ' parsed again.
        myViewbox.Width = 16
        myViewbox.Height = 16
        myViewbox.Child = myRectangle

        ' The caller receives the Viewbox itself; the shared field points at it only until the
        ' next icon function runs.
        Return myViewbox

    End Function

    ''' <summary>
    ''' Uses the same build steps as IconoEdicionDeshacer with different outline and foreground
    ''' geometries: a transparent bounds square, a light (246, 246, 246) layer, and then a (0, 83,
    ''' 156) layer on top.
    ''' </summary>
    Public Shared Function IconoEdicionRehacer() As Viewbox

        ' The shared fields are reset before drawing; here the new GeometryDrawing objects are
        ' configured directly, without a second allocation.
        myDrawingGroup = New DrawingGroup
        myGeometryDrawing01 = New GeometryDrawing
        myGeometryDrawing02 = New GeometryDrawing
        myGeometryDrawing03 = New GeometryDrawing
        myGeometryDrawing04 = New GeometryDrawing
        myDrawingBrush = New DrawingBrush

        myRectangle = New Rectangle
        myViewbox = New Viewbox

        ' Brush and Geometry are set on the instances created just above, so the reset must come
        ' first. Skipping it would change drawings that still belong to the previously returned
        ' icon.
        myGeometryDrawing01.Brush = New SolidColorBrush(Color.FromArgb(0, 255, 255, 255))
        myGeometryDrawing01.Geometry = Geometry.Parse("F1M16,16L0,16 0,0 16,0z")
        myDrawingGroup.Children.Add(myGeometryDrawing01)
        myGeometryDrawing02.Brush = New SolidColorBrush(Color.FromArgb(255, 246, 246, 246))
        myGeometryDrawing02.Geometry = Geometry.Parse("F1M2.8955,1.7363C4.0135,0.6173 5.5015,0.00229999999999997 7.0875,0.00229999999999997 8.5435,0.00229999999999997 9.9185,0.5223 10.9995,1.4743L10.9995,0.000299999999999967 14.9995,0.000299999999999967 14.9995,8.0003 6.9995,8.0003 6.9995,4.0103C6.5055,4.0383 6.0365,4.2523 5.6675,4.6203 5.3035,4.9853 5.1035,5.4693 5.1035,5.9843 5.1035,6.4993 5.3035,6.9833 5.6675,7.3473L11.6135,13.2933 8.9065,16.0003 8.6645,16.0003 2.8395,10.1753C1.7165,9.0533 1.1035,7.5603 1.1125,5.9713 1.1215,4.3813 1.7535,2.8773 2.8955,1.7363")
        myDrawingGroup.Children.Add(myGeometryDrawing02)
        myGeometryDrawing03.Brush = New SolidColorBrush(Color.FromArgb(255, 0, 83, 156))
        ' Commas and spaces both separate numbers in path syntax, so the mixed separators in this
        ' string parse the same way.
        myGeometryDrawing03.Geometry = Geometry.Parse("F1M3.6025,2.4434C5.5245,0.521400000000001,8.6515,0.5224,10.5725,2.4434L11.9995,3.8714 11.9995,1.0004 13.9995,1.0004 13.9995,7.0004 7.9995,7.0004 7.9995,5.0004 10.2995,5.0004 9.1575,3.8574C8.0165,2.7154 6.1595,2.7154 4.9605,3.9134 4.4085,4.4664 4.1035,5.2024 4.1035,5.9844 4.1035,6.7664 4.4085,7.5014 4.9605,8.0544L10.1995,13.2934 8.7855,14.7074 3.5465,9.4684C1.6245,7.5474,1.6245,4.4214,3.6025,2.4434")
        myDrawingGroup.Children.Add(myGeometryDrawing03)
        ' From here the wiring matches every DrawingGroup-based icon: the group goes into the
        ' brush, the brush into a 16-by-16 Rectangle's Fill, and the Rectangle into a 16-by-16
        ' Viewbox.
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
    ''' Builds four layers: the transparent bounds square, a light (246, 246, 246) shape, a dark
    ''' (65, 65, 65) shape, and a near-white (240, 239, 241) layer added last.
    ''' </summary>
    Public Shared Function IconoEdicionCortar() As Viewbox

        myDrawingGroup = New DrawingGroup
        myGeometryDrawing01 = New GeometryDrawing
        myGeometryDrawing02 = New GeometryDrawing
        myGeometryDrawing03 = New GeometryDrawing
        myGeometryDrawing04 = New GeometryDrawing
        myDrawingBrush = New DrawingBrush

        myRectangle = New Rectangle
        myViewbox = New Viewbox

        ' Follows the same reset-then-set pattern: all four GeometryDrawing fields were replaced
        ' just above, so these assignments touch only this icon's objects.
        myGeometryDrawing01.Brush = New SolidColorBrush(Color.FromArgb(0, 255, 255, 255))
        myGeometryDrawing01.Geometry = Geometry.Parse("F1M16,16L0,16 0,0 16,0z")
        myDrawingGroup.Children.Add(myGeometryDrawing01)
        myGeometryDrawing02.Brush = New SolidColorBrush(Color.FromArgb(255, 246, 246, 246))
        ' One C letter is followed by several coordinate triples, and each triple (two control
        ' points and an end point) continues the curve chain; the next L switches back to straight
        ' segments until another letter appears.
        myGeometryDrawing02.Geometry = Geometry.Parse("F1M11.5029,9C11.3339,9,11.1659,9.014,10.9999,9.041L10.9999,9C10.9999,8.455 10.8559,7.934 10.5839,7.478 11.7569,5.404 12.3779,4.291 12.5299,3.987 12.7349,3.576 12.9919,3.065 12.9999,2.498 13.0079,1.935 12.7629,1.348 12.3429,0.927L11.4139,0 10.3819,0 7.9999,4.764 5.6179,0 4.5889,0 3.6509,0.928000000000001C3.4529,1.125 2.9929,1.673 2.9999,2.475 3.0029,3.064 3.2799,3.619 3.4639,3.987 3.6189,4.296 4.2739,5.471 5.4149,7.479 5.1449,7.936 4.9999,8.456 4.9999,9L4.9999,9.04C4.8349,9.014 4.6679,9 4.5009,9 2.6039,9 0.9999,10.604 0.9999,12.5 0.9999,14.396 2.6039,16 4.5009,16 6.3649,16 7.9999,14.364 7.9999,12.5 7.9999,12.332 7.9999,12.332 7.9999,12.5 7.9999,14.396 9.6049,16 11.5029,16 13.3989,16 14.9999,14.396 14.9999,12.5 14.9999,10.604 13.3989,9 11.5029,9")
        myDrawingGroup.Children.Add(myGeometryDrawing02)
        myGeometryDrawing03.Brush = New SolidColorBrush(Color.FromArgb(255, 65, 65, 65))
        ' Several M commands in one string start separate figures inside one geometry, and all of
        ' them are filled with this layer's single brush.
        myGeometryDrawing03.Geometry = Geometry.Parse("F1M11.4932,14C10.6672,14 10.0002,13.341 10.0002,12.512 10.0002,11.682 10.6672,11 11.4932,11 12.3202,11 13.0002,11.682 13.0002,12.512 13.0002,13.341 12.3202,14 11.4932,14 M8.0022,10C7.4492,10 7.0002,9.553 7.0002,9 7.0002,8.448 7.4472,8 8.0002,8 8.5532,8 9.0002,8.448 9.0002,9 9.0002,9.553 8.5532,10 8.0022,10 M4.4882,14C3.6582,14 3.0002,13.352 3.0002,12.523 3.0002,11.693 3.6582,11 4.4882,11 5.3142,11 6.0002,11.693 6.0002,12.523 6.0002,13.352 5.3142,14 4.4882,14 M11.5032,10C11.0832,10,10.6842,10.127,10.3282,10.328L9.8202,9.82C9.9332,9.57 10.0002,9.293 10.0002,9 10.0002,8.436 9.7632,7.927 9.3862,7.562 10.3282,5.9 11.4392,3.932 11.6362,3.54 11.8062,3.198 11.9952,2.821 12.0002,2.484 12.0052,2.127 11.8152,1.815 11.6362,1.635L11.0002,1 8.0002,7 5.0002,1 4.3582,1.635C4.1802,1.812 3.9972,2.119 4.0002,2.469 4.0022,2.811 4.1852,3.193 4.3582,3.54 4.5552,3.932 5.6682,5.901 6.6132,7.564 6.2362,7.928 6.0002,8.436 6.0002,9 6.0002,9.293 6.0662,9.569 6.1802,9.82L5.6732,10.328C5.3162,10.127 4.9192,10 4.5012,10 3.1702,10 2.0002,11.172 2.0002,12.5 2.0002,13.828 3.1702,15 4.5012,15 5.8282,15 7.0002,13.828 7.0002,12.5 7.0002,12.081 6.8742,11.684 6.6732,11.328L7.1802,10.82C7.4312,10.934 7.7082,11 8.0012,11 8.2942,11 8.5702,10.934 8.8202,10.82L9.3272,11.328C9.1262,11.684 9.0002,12.081 9.0002,12.5 9.0002,13.828 10.1722,15 11.5032,15 12.8342,15 14.0002,13.828 14.0002,12.5 14.0002,11.172 12.8342,10 11.5032,10")
        myDrawingGroup.Children.Add(myGeometryDrawing03)
        ' Being the last layer, this near-white fill paints over any dark pixels it overlaps.
        myGeometryDrawing04.Brush = New SolidColorBrush(Color.FromArgb(255, 240, 239, 241))
        myGeometryDrawing04.Geometry = Geometry.Parse("F1M13,12.5117C13,11.6817 12.32,10.9997 11.493,10.9997 10.667,10.9997 10,11.6817 10,12.5117 10,13.3407 10.667,13.9997 11.493,13.9997 12.32,13.9997 13,13.3407 13,12.5117 M9,8.9997C9,8.4487 8.553,7.9997 8,7.9997 7.447,7.9997 7,8.4487 7,8.9997 7,9.5527 7.449,9.9997 8.002,9.9997 8.553,9.9997 9,9.5527 9,8.9997 M4.488,13.9997C3.658,13.9997 3,13.3517 3,12.5237 3,11.6937 3.658,10.9997 4.488,10.9997 5.314,10.9997 6,11.6937 6,12.5237 6,13.3517 5.314,13.9997 4.488,13.9997")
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
    ''' Builds four layers in the usual order: transparent bounds, a light (246, 246, 246)
    ''' background, dark (66, 66, 66) shapes, and near-white (240, 239, 241) shapes on top.
    ''' </summary>
    Public Shared Function IconoEdicionCopiar() As Viewbox

        myDrawingGroup = New DrawingGroup
        myGeometryDrawing01 = New GeometryDrawing
        myGeometryDrawing02 = New GeometryDrawing
        myGeometryDrawing03 = New GeometryDrawing
        myGeometryDrawing04 = New GeometryDrawing
        myDrawingBrush = New DrawingBrush

        myRectangle = New Rectangle
        myViewbox = New Viewbox

        myGeometryDrawing01.Brush = New SolidColorBrush(Color.FromArgb(0, 255, 255, 255))
        myGeometryDrawing01.Geometry = Geometry.Parse("F1M16,16L0,16 0,0 16,0z")
        myDrawingGroup.Children.Add(myGeometryDrawing01)
        myGeometryDrawing02.Brush = New SolidColorBrush(Color.FromArgb(255, 246, 246, 246))
        myGeometryDrawing02.Geometry = Geometry.Parse("F1M0.9999,-0.000199999999999534L0.9999,13.0008 5.0009,13.0008 5.0009,15.9998 15.9999,15.9998 15.9999,7.3788 11.6209,3.0008 10.6049,3.0008 7.6179,-0.000199999999999534z")
        myDrawingGroup.Children.Add(myGeometryDrawing02)
        myGeometryDrawing03.Brush = New SolidColorBrush(Color.FromArgb(255, 66, 66, 66))
        ' The dark string contains the same three sub-figures as the near-white layer added next,
        ' plus a fourth figure. Because the near-white layer is drawn over those three, they end
        ' up near-white, and only the uncovered part of the fourth figure stays dark.
        myGeometryDrawing03.Geometry = Geometry.Parse("F1M14,14L7,14 7,5 10,5 10,9 14,9z M6,11L3,11 3,2 6.798,2 8.81,4 6,4z M11,5.207L13.793,8 11,8z M11.207,4L10.19,4 7.202,1 2,1 2,12 6,12 6,15 15,15 15,7.793z")
        myDrawingGroup.Children.Add(myGeometryDrawing03)
        myGeometryDrawing04.Brush = New SolidColorBrush(Color.FromArgb(255, 240, 239, 241))
        myGeometryDrawing04.Geometry = Geometry.Parse("F1M14,14L7,14 7,5 10,5 10,9 14,9z M6,11L3,11 3,2 6.798,2 8.81,4 6,4z M11,5.207L13.793,8 11,8z")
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
    ''' Uses ColorFromExadecimal for its four brushes and allocates each GeometryDrawing just before
    ''' configuring it. The layers are transparent bounds (#00FFFFFF), light (#FFF6F6F6), near-white
    ''' (#FFEFEFF0), and dark (#FF424242) last.
    ''' </summary>
    Public Shared Function IconoEdicionCopiarTodo() As Viewbox

        ' Only the group is renewed up front. The drawings, brush, Rectangle and Viewbox are each
        ' replaced where they are first used below, which keeps them apart from earlier icons just
        ' as the up-front reset does in the functions above.
        myDrawingGroup = New DrawingGroup

        myGeometryDrawing01 = New GeometryDrawing
        ' "#00FFFFFF" parses to alpha 0, so this square is invisible and exists only to fix the
        ' group's bounds to the 16-by-16 grid.
        myGeometryDrawing01.Brush = ColorFromExadecimal("#00FFFFFF")
        myGeometryDrawing01.Geometry = Geometry.Parse("F1M16,16L0,16 0,0 16,0z")
        myDrawingGroup.Children.Add(myGeometryDrawing01)
        myGeometryDrawing02 = New GeometryDrawing
        myGeometryDrawing02.Brush = ColorFromExadecimal("#FFF6F6F6")
        myGeometryDrawing02.Geometry = Geometry.Parse("F1M0,-0.000199999999999534L0,13.0008 3,13.0008 3,15.9998 16,15.9998 16,3.0008 13,3.0008 13,-0.000199999999999534z")
        myDrawingGroup.Children.Add(myGeometryDrawing02)
        myGeometryDrawing03 = New GeometryDrawing
        myGeometryDrawing03.Brush = ColorFromExadecimal("#FFEFEFF0")
        myGeometryDrawing03.Geometry = Geometry.Parse("F1M12.8535,7.7104L12.1465,7.0034 8.2145,10.9354 6.8535,9.5754 6.1465,10.2824 8.2145,12.3494z M13.9995,14.0004L4.9995,14.0004 4.9995,5.0004 13.9995,5.0004z M10.9995,4.0004L3.9995,4.0004 3.9995,11.0004 1.9995,11.0004 1.9995,2.0004 10.9995,2.0004z")
        myDrawingGroup.Children.Add(myGeometryDrawing03)
        myGeometryDrawing04 = New GeometryDrawing
        ' Unlike the icons above, this one adds the dark layer after the near-white one, so the
        ' dark fill is what shows where the two overlap.
        myGeometryDrawing04.Brush = ColorFromExadecimal("#FF424242")
        myGeometryDrawing04.Geometry = Geometry.Parse("F1M8.2144,12.3496L6.1464,10.2826 6.8534,9.5756 8.2144,10.9356 12.1464,7.0036 12.8534,7.7106z M14.0004,13.9996L5.0004,13.9996 5.0004,4.9996 14.0004,4.9996z M4.0004,10.9996L2.0004,10.9996 2.0004,1.9996 11.0004,1.9996 11.0004,3.9996 4.0004,3.9996z M12.0004,3.9996L12.0004,0.999600000000001 1.0004,0.999600000000001 1.0004,11.9996 4.0004,11.9996 4.0004,14.9996 15.0004,14.9996 15.0004,3.9996z")
        myDrawingGroup.Children.Add(myGeometryDrawing04)

        ' A new brush here keeps this icon's Drawing from being replaced when another icon
        ' function assigns its own group.
        myDrawingBrush = New DrawingBrush()
        myDrawingBrush.Drawing = myDrawingGroup

        ' A new Rectangle is required because a Rectangle already inside the previous Viewbox
        ' cannot become the child of a second one.
        myRectangle = New Rectangle()
        myRectangle.Width = 16
        myRectangle.Height = 16
        myRectangle.Fill = myDrawingBrush

        myViewbox = New Viewbox()
        myViewbox.Width = 16
        myViewbox.Height = 16
        myViewbox.Child = myRectangle

        Return myViewbox

    End Function

    ''' <summary>
    ''' Builds four layers: transparent bounds, a light (#FFF6F6F6) background, dark (#FF424242)
    ''' shapes, and near-white (#FFEFEFF0) shapes drawn over them.
    ''' </summary>
    Public Shared Function IconoEdicionPegar() As Viewbox

        myDrawingGroup = New DrawingGroup

        myGeometryDrawing01 = New GeometryDrawing
        myGeometryDrawing01.Brush = ColorFromExadecimal("#00FFFFFF")
        myGeometryDrawing01.Geometry = Geometry.Parse("F1M16,16L0,16 0,0 16,0z")
        myDrawingGroup.Children.Add(myGeometryDrawing01)
        myGeometryDrawing02 = New GeometryDrawing
        myGeometryDrawing02.Brush = ColorFromExadecimal("#FFF6F6F6")
        myGeometryDrawing02.Geometry = Geometry.Parse("F1M6,16L6,15 1,15 1,2 4.171,2C4.584,0.836 5.696,0 7,0 8.304,0 9.416,0.836 9.829,2L13,2 13,6 15,6 15,16z")
        myDrawingGroup.Children.Add(myGeometryDrawing02)
        myGeometryDrawing03 = New GeometryDrawing
        myGeometryDrawing03.Brush = ColorFromExadecimal("#FF424242")
        ' The dark string repeats the three sub-figures of the near-white layer and adds a fourth.
        ' Drawing the near-white layer afterwards leaves those three light, and only the uncovered
        ' rest of the fourth stays dark.
        myGeometryDrawing03.Geometry = Geometry.Parse("F1M13,14L8,14 8,8 13,8z M3,13L3,4 4,4 4,6 10,6 10,4 11,4 11,7 7,7 7,13z M5,4L6,4 6,3C6,2.449 6.449,2 7,2 7.551,2 8,2.449 8,3L8,4 9,4 9,5 5,5z M12,7L12,3 9,3C9,1.897 8.103,1 7,1 5.897,1 5,1.897 5,3L2,3 2,14 7,14 7,15 14,15 14,7z")
        myDrawingGroup.Children.Add(myGeometryDrawing03)
        myGeometryDrawing04 = New GeometryDrawing
        myGeometryDrawing04.Brush = ColorFromExadecimal("#FFEFEFF0")
        myGeometryDrawing04.Geometry = Geometry.Parse("F1M13,14L8,14 8,8 13,8z M3,13L3,4 4,4 4,6 10,6 10,4 11,4 11,7 7,7 7,13z M5,4L6,4 6,3C6,2.449 6.449,2 7,2 7.551,2 8,2.449 8,3L8,4 9,4 9,5 5,5z")
        myDrawingGroup.Children.Add(myGeometryDrawing04)

        myDrawingBrush = New DrawingBrush()
        myDrawingBrush.Drawing = myDrawingGroup

        myRectangle = New Rectangle()
        myRectangle.Width = 16
        myRectangle.Height = 16
        myRectangle.Fill = myDrawingBrush

        myViewbox = New Viewbox()
        myViewbox.Width = 16
        myViewbox.Height = 16
        myViewbox.Child = myRectangle

        Return myViewbox

    End Function

    ''' <summary>
    ''' A three-layer icon built with the same steps as the others: transparent bounds, a light
    ''' (#FFF6F6F6) shape, and a dark (#FF424242) shape on top. IconoEdicionEliminar builds a
    ''' separate design.
    ''' </summary>
    Public Shared Function IconoEdicionEliminarOld() As Viewbox

        myDrawingGroup = New DrawingGroup

        myGeometryDrawing01 = New GeometryDrawing
        myGeometryDrawing01.Brush = ColorFromExadecimal("#00FFFFFF")
        myGeometryDrawing01.Geometry = Geometry.Parse("F1M16,16L0,16 0,0 16,0z")
        myDrawingGroup.Children.Add(myGeometryDrawing01)
        myGeometryDrawing02 = New GeometryDrawing
        myGeometryDrawing02.Brush = ColorFromExadecimal("#FFF6F6F6")
        myGeometryDrawing02.Geometry = Geometry.Parse("F1M8.0001,5.1721L3.4571,0.6291 0.629099999999999,3.4571 5.1721,8.0001 0.629099999999999,12.5431 3.4571,15.3711 8.0001,10.8281 12.5431,15.3711 15.3711,12.5431 10.8281,8.0001 15.3711,3.4571 12.5431,0.6291z")
        myDrawingGroup.Children.Add(myGeometryDrawing02)
        myGeometryDrawing03 = New GeometryDrawing
        myGeometryDrawing03.Brush = ColorFromExadecimal("#FF424242")
        ' No layer is added after this dark shape, so all of it stays visible.
        myGeometryDrawing03.Geometry = Geometry.Parse("F1M9.4141,8L13.9571,12.543 12.5431,13.957 8.0001,9.414 3.4571,13.957 2.0431,12.543 6.5861,8 2.0431,3.457 3.4571,2.043 8.0001,6.586 12.5431,2.043 13.9571,3.457z")
        myDrawingGroup.Children.Add(myGeometryDrawing03)

        myDrawingBrush = New DrawingBrush()
        myDrawingBrush.Drawing = myDrawingGroup

        myRectangle = New Rectangle()
        myRectangle.Width = 16
        myRectangle.Height = 16
        myRectangle.Fill = myDrawingBrush

        myViewbox = New Viewbox()
        myViewbox.Width = 16
        myViewbox.Height = 16
        myViewbox.Child = myRectangle

        Return myViewbox

    End Function

    ''' <summary>
    ''' Builds its three layers by reusing the myGeometryDrawing01 field. Each New GeometryDrawing()
    ''' call gives a distinct object, and the group keeps all three because its Children collection
    ''' holds a reference to each one added.
    ''' </summary>
    Public Shared Function IconoEdicionEliminar() As Viewbox

        myDrawingGroup = New DrawingGroup

        myGeometryDrawing01 = New GeometryDrawing()
        ' "#00212121" has alpha 0, so this first square is invisible and only sets the 16-by-16
        ' bounds, like the #00FFFFFF square in the other icons.
        myGeometryDrawing01.Brush = ColorFromExadecimal("#00212121")
        ' H and V draw horizontal and vertical lines to the given x or y, so this is the same
        ' 16-by-16 square written more compactly.
        myGeometryDrawing01.Geometry = Geometry.Parse("F1M16,16H0V0H16Z")
        myDrawingGroup.Children.Add(myGeometryDrawing01)

        ' Reassigning the field leaves the earlier layer in place, because the group's Children
        ' already holds it; from here on the field refers only to the new drawing.
        myGeometryDrawing01 = New GeometryDrawing()
        ' An alpha of 0x19 is 25 out of 255, about 10 percent opacity, so this rectangle is a
        ' faint tint of the #212121 color that the next layer uses fully opaque.
        myGeometryDrawing01.Brush = ColorFromExadecimal("#19212121")
        ' The lowercase v is relative: from (12.5, 2.5) it moves down 13 to (12.5, 15.5), and then
        ' H2.5 and V2.5 complete the rectangle back to the start.
        myGeometryDrawing01.Geometry = Geometry.Parse("F1M12.5,2.5v13H2.5V2.5Z")
        myDrawingGroup.Children.Add(myGeometryDrawing01)

        myGeometryDrawing01 = New GeometryDrawing()
        myGeometryDrawing01.Brush = ColorFromExadecimal("#FF212121")
        ' A draws elliptical arcs (radius 1 here), and lowercase commands such as l, h, m and v
        ' are offsets from the current point rather than absolute coordinates.
        myGeometryDrawing01.Geometry = Geometry.Parse("F1M14,2H10V1A1,1,0,0,0,9,0H6A1,1,0,0,0,5,1V2H1V3H2V15.5l.5.5h10l.5-.5V3h1ZM6,1H9V2H6Zm6,14H3V3h9ZM5,13V5H6v8Zm5,0H9V5h1ZM8,13H7V5H8Z")
        myDrawingGroup.Children.Add(myGeometryDrawing01)

        myDrawingBrush = New DrawingBrush()
        myDrawingBrush.Drawing = myDrawingGroup

        myRectangle = New Rectangle()
        myRectangle.Width = 16
        myRectangle.Height = 16
        myRectangle.Fill = myDrawingBrush

        myViewbox = New Viewbox()
        myViewbox.Width = 16
        myViewbox.Height = 16
        myViewbox.Child = myRectangle

        Return myViewbox

    End Function

    ''' <summary>
    ''' Builds four layers: transparent bounds, a light (#FFF6F6F6) circle, near-white (#FFEFEFF0)
    ''' regions, and dark (#FF424242) shapes drawn last.
    ''' </summary>
    Public Shared Function IconoEdicionBuscarEnGoogle() As Viewbox

        myDrawingGroup = New DrawingGroup

        myGeometryDrawing01 = New GeometryDrawing
        myGeometryDrawing01.Brush = ColorFromExadecimal("#00FFFFFF")
        myGeometryDrawing01.Geometry = Geometry.Parse("F1M16,16L0,16 0,0 16,0z")
        myDrawingGroup.Children.Add(myGeometryDrawing01)
        myGeometryDrawing02 = New GeometryDrawing
        myGeometryDrawing02.Brush = ColorFromExadecimal("#FFF6F6F6")
        ' This is a circle of radius 8 around (8, 8) made of four cubic Bézier segments from (16,
        ' 8) through (8, 16), (0, 8) and (8, 0). Each control point lies 4.418 from its end point,
        ' which is 8 times the usual 0.5523 circle-approximation factor.
        myGeometryDrawing02.Geometry = Geometry.Parse("F1M16,8C16,12.418 12.418,16 8,16 3.582,16 0,12.418 0,8 0,3.582 3.582,0 8,0 12.418,0 16,3.582 16,8")
        myDrawingGroup.Children.Add(myGeometryDrawing02)
        myGeometryDrawing03 = New GeometryDrawing
        myGeometryDrawing03.Brush = ColorFromExadecimal("#FFEFEFF0")
        ' Drawn before the dark layer, these near-white regions stay visible only where the dark
        ' layer added next does not paint over them.
        myGeometryDrawing03.Geometry = Geometry.Parse("F1M13.5078,9.6475C12.4668,10.0395 11.5158,10.2665 10.6218,10.3815 10.3508,11.3605 9.9298,12.4285 9.3838,13.5755 11.3578,13.0865 12.9298,11.5845 13.5078,9.6475 M6.2118,13.4625C5.7728,12.3855 5.4368,11.3165 5.2308,10.2695 4.1978,10.1035 3.2838,9.8695 2.4868,9.6255 3.0208,11.4385 4.4218,12.8765 6.2118,13.4625 M2.2708,8.4035C3.0478,8.6675 3.9778,8.9355 5.0538,9.1305 4.9888,8.5775 4.9488,8.0295 4.9548,7.4945 4.9598,7.0565 4.9898,6.6415 5.0318,6.2365 4.1808,6.0905 3.4178,5.8995 2.7328,5.6975 2.4238,6.4035 2.2498,7.1805 2.2498,8.0005 2.2498,8.1365 2.2608,8.2695 2.2708,8.4035 M3.2818,4.7175C3.8608,4.8805 4.4928,5.0335 5.1848,5.1535 5.3618,4.1995 5.6268,3.3685 5.9168,2.6455 4.8458,3.0625 3.9298,3.7885 3.2818,4.7175 M7.2678,2.3015C6.8848,3.0955 6.4338,4.0945 6.1998,5.3105 6.7588,5.3735 7.4008,5.4145 7.9998,5.4205 8.5708,5.4255 9.1288,5.4205 9.6998,5.3815 9.4228,4.1205 8.9558,3.0855 8.4878,2.2745 8.3268,2.2615 8.1648,2.2505 7.9998,2.2505 7.7508,2.2505 7.5078,2.2715 7.2678,2.3015 M9.6998,9.3755C9.8408,8.7085 9.9608,8.0835 9.9548,7.5055 9.9508,7.1445 9.9228,6.7985 9.8848,6.4595 9.3798,6.4985 8.8878,6.5135 8.3998,6.5135 8.2648,6.5135 8.1348,6.5115 7.9998,6.5105 7.3488,6.5035 6.7148,6.4595 6.1118,6.3905 6.0758,6.7505 6.0488,7.1195 6.0448,7.5055 6.0388,8.0885 6.0158,8.6405 6.0998,9.2505 6.6898,9.3195 7.3638,9.4145 7.9998,9.4205 8.5818,9.4235 9.1158,9.4165 9.6998,9.3755 M8.0988,13.7455C8.6928,12.5625 9.1458,11.4765 9.4508,10.4855 9.0968,10.5025 8.7448,10.5125 8.3978,10.5125 8.2628,10.5125 8.1288,10.5125 7.9938,10.5105 7.4348,10.5045 6.8918,10.4705 6.3678,10.4185 6.6088,11.5005 6.9928,12.6085 7.4958,13.7245 7.6618,13.7395 7.8298,13.7505 7.9998,13.7505 8.0328,13.7505 8.0658,13.7465 8.0988,13.7455 M9.8808,2.5715C10.2468,3.3365 10.5838,4.2245 10.7978,5.2555 11.4148,5.1605 12.0628,4.9965 12.7488,4.7595 12.0598,3.7515 11.0568,2.9785 9.8808,2.5715 M10.9688,6.3375C11.6958,6.2245 12.4628,6.0305 13.2848,5.7345 13.5838,6.4295 13.7498,7.1955 13.7498,8.0005 13.7498,8.1265 13.7388,8.2505 13.7318,8.3745 12.6938,8.8265 11.7598,9.0955 10.8838,9.2375 10.9938,8.6255 11.0508,8.0435 11.0448,7.4945 11.0408,7.0935 11.0098,6.7115 10.9688,6.3375")
        myDrawingGroup.Children.Add(myGeometryDrawing03)
        myGeometryDrawing04 = New GeometryDrawing
        myGeometryDrawing04.Brush = ColorFromExadecimal("#FF424242")
        myGeometryDrawing04.Geometry = Geometry.Parse("F1M9.3838,13.5752C9.9298,12.4292 10.3508,11.3602 10.6218,10.3822 11.5158,10.2662 12.4668,10.0392 13.5078,9.6472 12.9298,11.5842 11.3578,13.0872 9.3838,13.5752 M2.4868,9.6252C3.2838,9.8692 4.1978,10.1032 5.2308,10.2692 5.4368,11.3162 5.7728,12.3862 6.2118,13.4632 4.4218,12.8772 3.0208,11.4382 2.4868,9.6252 M2.2498,8.0002C2.2498,7.1802 2.4238,6.4032 2.7328,5.6972 3.4178,5.8992 4.1808,6.0912 5.0318,6.2362 4.9898,6.6412 4.9598,7.0562 4.9548,7.4942 4.9488,8.0292 4.9888,8.5772 5.0538,9.1312 3.9778,8.9352 3.0478,8.6672 2.2708,8.4032 2.2608,8.2692 2.2498,8.1372 2.2498,8.0002 M5.9168,2.6452C5.6268,3.3682 5.3618,4.1992 5.1848,5.1532 4.4928,5.0332 3.8608,4.8812 3.2818,4.7182 3.9298,3.7882 4.8458,3.0622 5.9168,2.6452 M7.9998,2.2502C8.1648,2.2502 8.3268,2.2612 8.4878,2.2742 8.9558,3.0862 9.4318,4.1202 9.7088,5.3822 9.1378,5.4212 8.5758,5.4262 8.0058,5.4212 7.4058,5.4142 6.8248,5.3732 6.2668,5.3102 6.4998,4.0952 6.8848,3.0962 7.2678,2.3022 7.5078,2.2712 7.7508,2.2502 7.9998,2.2502 M8.0058,9.4212C7.3698,9.4142 6.7578,9.3672 6.1678,9.2982 6.0838,8.6882 6.0388,8.0892 6.0448,7.5062 6.0488,7.1192 6.0758,6.7502 6.1128,6.3902 6.7148,6.4592 7.3428,6.5042 7.9938,6.5112 8.1288,6.5122 8.2628,6.5132 8.3978,6.5132 8.8858,6.5132 9.3798,6.4982 9.8848,6.4592 9.9228,6.7992 9.9508,7.1442 9.9548,7.5062 9.9608,8.0832 9.8868,8.7082 9.7458,9.3752 9.1618,9.4162 8.5878,9.4242 8.0058,9.4212 M7.9998,13.7502C7.8298,13.7502 7.6618,13.7392 7.4958,13.7242 6.9928,12.6082 6.6088,11.5002 6.3678,10.4192 6.8918,10.4712 7.4348,10.5052 7.9938,10.5112 8.1288,10.5122 8.2628,10.5122 8.3978,10.5122 8.7448,10.5122 9.0968,10.5032 9.4508,10.4852 9.1458,11.4762 8.6928,12.5622 8.0988,13.7452 8.0658,13.7462 8.0328,13.7502 7.9998,13.7502 M12.7488,4.7602C12.0628,4.9962 11.4148,5.1602 10.7978,5.2562 10.5838,4.2242 10.2468,3.3372 9.8808,2.5712 11.0568,2.9782 12.0598,3.7512 12.7488,4.7602 M10.9688,6.3382C11.6958,6.2242 12.4628,6.0302 13.2848,5.7342 13.5838,6.4292 13.7498,7.1952 13.7498,8.0002 13.7498,8.1262 13.7388,8.2502 13.7318,8.3742 12.6938,8.8262 11.7598,9.0962 10.8838,9.2372 10.9938,8.6252 11.0508,8.0432 11.0448,7.4942 11.0408,7.0942 11.0098,6.7122 10.9688,6.3382 M14.9998,8.0002C14.9998,7.9202 14.9898,7.8432 14.9878,7.7632 14.8628,4.0082 11.7858,1.0002 7.9998,1.0002 4.1338,1.0002 0.9998,4.1342 0.9998,8.0002 0.9998,8.2042 1.0118,8.4052 1.0298,8.6032 1.0458,8.7832 1.0708,8.9612 1.1008,9.1362 1.1018,9.1412 1.1018,9.1472 1.1028,9.1532 1.5918,12.0962 3.9088,14.4112 6.8528,14.8982L6.8728,14.9012C7.0468,14.9292 7.2218,14.9542 7.3998,14.9702 7.5978,14.9882 7.7968,15.0002 7.9998,15.0002 8.2318,15.0002 8.4598,14.9872 8.6848,14.9662 12.2298,14.6212 14.9998,11.6352 14.9998,8.0002")
        myDrawingGroup.Children.Add(myGeometryDrawing04)

        myDrawingBrush = New DrawingBrush()
        myDrawingBrush.Drawing = myDrawingGroup

        myRectangle = New Rectangle()
        myRectangle.Width = 16
        myRectangle.Height = 16
        myRectangle.Fill = myDrawingBrush

        myViewbox = New Viewbox()
        myViewbox.Width = 16
        myViewbox.Height = 16
        myViewbox.Child = myRectangle

        Return myViewbox

    End Function

    ''' <summary>
    ''' Builds four layers: transparent bounds, a light (#FFF6F6F6) outline shape, a near-white
    ''' (#FFF0EFF1) circle, and the dark (#FF424242) shape last.
    ''' </summary>
    Public Shared Function IconoEdicionBuscar() As Viewbox

        myDrawingGroup = New DrawingGroup

        myGeometryDrawing01 = New GeometryDrawing
        myGeometryDrawing01.Brush = ColorFromExadecimal("#00FFFFFF")
        myGeometryDrawing01.Geometry = Geometry.Parse("F1M16,16L0,16 0,0 16,0z")
        myDrawingGroup.Children.Add(myGeometryDrawing01)
        myGeometryDrawing02 = New GeometryDrawing
        myGeometryDrawing02.Brush = ColorFromExadecimal("#FFF6F6F6")
        myGeometryDrawing02.Geometry = Geometry.Parse("F1M16,5.8335C16,9.0495 13.384,11.6665 10.167,11.6665 9.136,11.6665 8.144,11.3925 7.254,10.8675L2.561,15.5605C2.277,15.8435 1.9,16.0005 1.5,16.0005 1.1,16.0005 0.723000000000001,15.8435 0.439,15.5605 -0.146000000000001,14.9755 -0.146000000000001,14.0245 0.439,13.4395L5.133,8.7445C4.608,7.8555 4.333,6.8635 4.333,5.8335 4.333,2.6165 6.95,0.000500000000000611 10.167,0.000500000000000611 13.384,0.000500000000000611 16,2.6165 16,5.8335")
        myDrawingGroup.Children.Add(myGeometryDrawing02)
        myGeometryDrawing03 = New GeometryDrawing
        myGeometryDrawing03.Brush = ColorFromExadecimal("#FFF0EFF1")
        ' A circle centred on (10.167, 5.8335) with a radius of about 3.833; its extremes are x
        ' 6.333 to 14 and y 2.0005 to 9.6665.
        myGeometryDrawing03.Geometry = Geometry.Parse("F1M14,5.8335C14,7.9475 12.28,9.6665 10.167,9.6665 8.053,9.6665 6.333,7.9475 6.333,5.8335 6.333,3.7195 8.053,2.0005 10.167,2.0005 12.28,2.0005 14,3.7195 14,5.8335")
        myDrawingGroup.Children.Add(myGeometryDrawing03)
        myGeometryDrawing04 = New GeometryDrawing
        myGeometryDrawing04.Brush = ColorFromExadecimal("#FF424242")
        ' The first figure here is a circle of the same centre and radius as the near-white one,
        ' and the second, larger outline runs the opposite way around that centre. Under the
        ' Nonzero rule the inner circle therefore becomes a hole, and the near-white circle
        ' beneath shows through it.
        myGeometryDrawing04.Geometry = Geometry.Parse("F1M10.167,9.667C8.053,9.667 6.334,7.947 6.334,5.834 6.334,3.72 8.053,2 10.167,2 12.28,2 14,3.72 14,5.834 14,7.947 12.28,9.667 10.167,9.667 M10.167,1C7.502,1 5.334,3.168 5.334,5.834 5.334,6.985 5.755,8.03 6.431,8.862L1.147,14.146C0.951000000000001,14.342 0.951000000000001,14.658 1.147,14.854 1.244,14.951 1.372,15 1.5,15 1.628,15 1.756,14.951 1.854,14.854L7.138,9.569C7.969,10.245 9.015,10.667 10.167,10.667 12.832,10.667 15,8.499 15,5.834 15,3.168 12.832,1 10.167,1")
        myDrawingGroup.Children.Add(myGeometryDrawing04)

        myDrawingBrush = New DrawingBrush()
        myDrawingBrush.Drawing = myDrawingGroup

        myRectangle = New Rectangle()
        myRectangle.Width = 16
        myRectangle.Height = 16
        myRectangle.Fill = myDrawingBrush

        myViewbox = New Viewbox()
        myViewbox.Width = 16
        myViewbox.Height = 16
        myViewbox.Child = myRectangle

        Return myViewbox

    End Function

    ''' <summary>
    ''' Needs five layers, so the fifth is a local GeometryDrawing rather than a shared field. The
    ''' layers are transparent bounds, a light (#FFF6F6F6) outline, a dark (#FF414141) shape, a blue
    ''' (#FF00529C) shape, and a near-white (#FFF0EFF1) circle last.
    ''' </summary>
    Public Shared Function IconoEdicionBuscarSiguiente() As Viewbox

        myDrawingGroup = New DrawingGroup

        myGeometryDrawing01 = New GeometryDrawing
        myGeometryDrawing01.Brush = ColorFromExadecimal("#00FFFFFF")
        myGeometryDrawing01.Geometry = Geometry.Parse("F1M16,16L0,16 0,0 16,0z")
        myDrawingGroup.Children.Add(myGeometryDrawing01)
        myGeometryDrawing02 = New GeometryDrawing
        myGeometryDrawing02.Brush = ColorFromExadecimal("#FFF6F6F6")
        myGeometryDrawing02.Geometry = Geometry.Parse("F1M11.5,5C11.31,5,11.126,5.027,10.943,5.056L12,4 8,0 2,0 4,2 2,2 2,6 4,6 2,8 8,8 8.056,7.943C8.027,8.126 8,8.31 8,8.5 8,8.822 8.046,9.139 8.137,9.449L5.5,12 8,14.5 10.551,11.863C10.861,11.954 11.178,12 11.5,12 13.43,12 15,10.43 15,8.5 15,6.57 13.43,5 11.5,5")
        myDrawingGroup.Children.Add(myGeometryDrawing02)
        myGeometryDrawing03 = New GeometryDrawing
        myGeometryDrawing03.Brush = ColorFromExadecimal("#FF414141")
        ' The first figure is a circle of radius 1.5 around (11.5, 8.5), spanning x 10 to 13 and y
        ' 7 to 10. The second is a radius-2.5 outline around the same centre, joined by straight
        ' segments to the points (8, 13) and (7, 12).
        myGeometryDrawing03.Geometry = Geometry.Parse("F1M13,8.5C13,7.672 12.328,7 11.5,7 10.672,7 10,7.672 10,8.5 10,9.328 10.672,10 11.5,10 12.328,10 13,9.328 13,8.5 M14,8.5C14,9.881 12.881,11 11.5,11 11.068,11 10.668,10.881 10.312,10.688L8,13 7,12 9.312,9.688C9.119,9.332 9,8.932 9,8.5 9,7.119 10.119,6 11.5,6 12.881,6 14,7.119 14,8.5")
        myDrawingGroup.Children.Add(myGeometryDrawing03)
        myGeometryDrawing04 = New GeometryDrawing
        myGeometryDrawing04.Brush = ColorFromExadecimal("#FF00529C")
        myGeometryDrawing04.Geometry = Geometry.Parse("F1M5,7L7,5 3,5 3,3 7,3 5,1 7,1 10,4 7,7z")
        myDrawingGroup.Children.Add(myGeometryDrawing04)

        ' A local variable is enough, because the group keeps its own reference and nothing
        ' outside this call needs the fifth layer.
        Dim myGeometryDrawing05 As New GeometryDrawing
        myGeometryDrawing05.Brush = ColorFromExadecimal("#FFF0EFF1")
        ' This is the same circle as the first figure of the dark layer, radius 1.5 around (11.5,
        ' 8.5). Adding it last paints that circle near-white, whatever the dark layer's fill rule
        ' left there.
        myGeometryDrawing05.Geometry = Geometry.Parse("F1M10,8.5C10,9.328 10.672,10 11.5,10 12.328,10 13,9.328 13,8.5 13,7.672 12.328,7 11.5,7 10.672,7 10,7.672 10,8.5")
        myDrawingGroup.Children.Add(myGeometryDrawing05)

        myDrawingBrush = New DrawingBrush()
        myDrawingBrush.Drawing = myDrawingGroup

        myRectangle = New Rectangle()
        myRectangle.Width = 16
        myRectangle.Height = 16
        myRectangle.Fill = myDrawingBrush

        myViewbox = New Viewbox()
        myViewbox.Width = 16
        myViewbox.Height = 16
        myViewbox.Child = myRectangle

        Return myViewbox

    End Function

    ''' <summary>
    ''' Has the same five-layer structure as IconoEdicionBuscarSiguiente, with the circle moved one
    ''' unit right to (12.5, 8.5) and a different blue shape.
    ''' </summary>
    Public Shared Function IconoEdicionBuscarAnterior() As Viewbox

        myDrawingGroup = New DrawingGroup

        myGeometryDrawing01 = New GeometryDrawing
        myGeometryDrawing01.Brush = ColorFromExadecimal("#00FFFFFF")
        myGeometryDrawing01.Geometry = Geometry.Parse("F1M16,16L0,16 0,0 16,0z")
        myDrawingGroup.Children.Add(myGeometryDrawing01)
        myGeometryDrawing02 = New GeometryDrawing
        myGeometryDrawing02.Brush = ColorFromExadecimal("#FFF6F6F6")
        myGeometryDrawing02.Geometry = Geometry.Parse("F1M12.5,5C11.961,5,11.457,5.133,11,5.351L11,2 8.414,2 10.414,0 5.586,0 1.586,4 5.586,8 9.051,8C9.027,8.164 9,8.328 9,8.5 9,8.822 9.046,9.139 9.137,9.449L6.5,12 9,14.5 11.551,11.863C11.861,11.954 12.178,12 12.5,12 14.43,12 16,10.43 16,8.5 16,6.57 14.43,5 12.5,5")
        myDrawingGroup.Children.Add(myGeometryDrawing02)
        myGeometryDrawing03 = New GeometryDrawing
        myGeometryDrawing03.Brush = ColorFromExadecimal("#FF414141")
        myGeometryDrawing03.Geometry = Geometry.Parse("F1M14,8.5C14,7.672 13.328,7 12.5,7 11.672,7 11,7.672 11,8.5 11,9.328 11.672,10 12.5,10 13.328,10 14,9.328 14,8.5 M15,8.5C15,9.881 13.881,11 12.5,11 12.068,11 11.668,10.881 11.312,10.688L9,13 8,12 10.312,9.688C10.119,9.332 10,8.932 10,8.5 10,7.119 11.119,6 12.5,6 13.881,6 15,7.119 15,8.5")
        myDrawingGroup.Children.Add(myGeometryDrawing03)
        myGeometryDrawing04 = New GeometryDrawing
        myGeometryDrawing04.Brush = ColorFromExadecimal("#FF00529C")
        ' A closed polygon of straight segments: the L letter stays in effect for every following
        ' coordinate pair until z closes the figure.
        myGeometryDrawing04.Geometry = Geometry.Parse("F1M8,7L6,7 3,4 6,1 8,1 6,3 10,3 10,5 6,5z")
        myDrawingGroup.Children.Add(myGeometryDrawing04)

        Dim myGeometryDrawing05 As New GeometryDrawing
        myGeometryDrawing05.Brush = ColorFromExadecimal("#FFF0EFF1")
        ' A near-white circle of radius 1.5 around (12.5, 8.5), identical to the first figure of
        ' the dark layer and drawn last so that its color shows there.
        myGeometryDrawing05.Geometry = Geometry.Parse("F1M11,8.5C11,9.328 11.672,10 12.5,10 13.328,10 14,9.328 14,8.5 14,7.672 13.328,7 12.5,7 11.672,7 11,7.672 11,8.5")
        myDrawingGroup.Children.Add(myGeometryDrawing05)

        myDrawingBrush = New DrawingBrush()
        myDrawingBrush.Drawing = myDrawingGroup

        myRectangle = New Rectangle()
        myRectangle.Width = 16
        myRectangle.Height = 16
        myRectangle.Fill = myDrawingBrush

        myViewbox = New Viewbox()
        myViewbox.Width = 16
        myViewbox.Height = 16
        myViewbox.Child = myRectangle

        Return myViewbox

    End Function

    ''' <summary>
    ''' Builds six layers, the last two as locals: transparent bounds, a light (#FFF6F6F6)
    ''' background, two dark (#FF414141) layers, a blue (#FF00529C) shape, and a near-white
    ''' (#FFF0EFF1) layer on top.
    ''' </summary>
    Public Shared Function IconoEdicionBuscarRemplazar() As Viewbox

        myDrawingGroup = New DrawingGroup

        myGeometryDrawing01 = New GeometryDrawing
        myGeometryDrawing01.Brush = ColorFromExadecimal("#00FFFFFF")
        myGeometryDrawing01.Geometry = Geometry.Parse("F1M16,16L0,16 0,0 16,0z")
        myDrawingGroup.Children.Add(myGeometryDrawing01)
        myGeometryDrawing02 = New GeometryDrawing
        myGeometryDrawing02.Brush = ColorFromExadecimal("#FFF6F6F6")
        myGeometryDrawing02.Geometry = Geometry.Parse("F1M14.8486,3.9243C14.7476,3.5743 14.5866,3.2573 14.3666,2.9793 14.1336,2.6863 13.8366,2.4543 13.4906,2.2913 13.1436,2.1263 12.7436,2.0423 12.2996,2.0423 12.1706,2.0423 12.0466,2.0503 11.9276,2.0653L11.9276,0.000300000000000633 8.9996,0.000300000000000633 8.9996,1.0003 5.4786,1.0003C4.2476,1.0003,3.1856,1.9223,3.0106,3.1453L2.9996,3.2163 2.9996,3.5863 1.9996,2.5863 1.9996,6.9143 3.0856,8.0003 0.999599999999999,8.0003 0.999599999999999,16.0003 9.9996,16.0003 9.9996,8.0003 5.9136,8.0003 6.9996,6.9143 6.9996,4.0003 8.9996,4.0003 8.9996,7.9083 11.4026,7.9083C11.4266,7.9143 11.4506,7.9203 11.4746,7.9263 11.6696,7.9753 11.8816,8.0003 12.1026,8.0003 12.5486,8.0003 12.9576,7.9183 13.3196,7.7573 13.6816,7.5953 13.9966,7.3633 14.2626,7.0593 14.5036,6.7773 14.6896,6.4403 14.8146,6.0563 14.9276,5.7073 14.9856,5.3253 14.9856,4.9223 14.9856,4.5753 14.9396,4.2403 14.8486,3.9243")
        myDrawingGroup.Children.Add(myGeometryDrawing02)
        myGeometryDrawing03 = New GeometryDrawing
        myGeometryDrawing03.Brush = ColorFromExadecimal("#FF414141")
        ' The second figure is a 7-by-6 rectangle from (2, 8.9997) to (9, 14.9997). The trailing
        ' M2,8.9997 starts a figure that has no segments, so it adds no area.
        myGeometryDrawing03.Geometry = Geometry.Parse("F1M7,11.0107C7,10.9187 6.732,10.8447 6.586,10.7887 6.437,10.7327 6.276,10.7047 6.104,10.7047 5.935,10.7047 5.775,10.7347 5.625,10.7927 5.477,10.8517 5.348,10.9357 5.238,11.0487 5.131,11.1597 5.045,11.2987 4.982,11.4627 4.92,11.6267 4.889,11.8147 4.889,12.0257 4.889,12.2227 4.916,12.4007 4.971,12.5587 5.025,12.7157 5.105,12.8497 5.209,12.9587 5.312,13.0687 5.437,13.1537 5.586,13.2127 5.733,13.2727 5.901,13.3027 6.088,13.3027 6.163,13.3027 6.241,13.2937 6.321,13.2767 6.4,13.2587 6.48,13.2367 6.559,13.2067 6.638,13.1787 6.717,13.1447 6.792,13.1067 6.867,13.0687 7,13.0267 7,12.9817L7,13.7537C7,13.8307 6.707,13.8927 6.531,13.9397 6.355,13.9847 6.146,14.0077 5.905,14.0077 5.612,14.0077 5.348,13.9597 5.114,13.8647 4.878,13.7687 4.678,13.6347 4.514,13.4647 4.348,13.2947 4.222,13.0927 4.133,12.8607 4.044,12.6267 4,12.3747 4,12.1047 4,11.7857 4.048,11.4977 4.145,11.2387 4.24,10.9807 4.379,10.7587 4.559,10.5757 4.738,10.3927 4.957,10.2517 5.213,10.1507 5.469,10.0497 5.756,9.9997 6.074,9.9997 6.176,9.9997 6.273,10.0057 6.366,10.0177 6.459,10.0317 6.545,10.0467 6.623,10.0647 6.701,10.0837 6.775,10.1037 6.839,10.1267 6.902,10.1487 7,10.1717 7,10.1937z M2,14.9997L9,14.9997 9,8.9997 2,8.9997z M2,8.9997")
        myDrawingGroup.Children.Add(myGeometryDrawing03)
        myGeometryDrawing04 = New GeometryDrawing
        myGeometryDrawing04.Brush = ColorFromExadecimal("#FF414141")
        ' Inside this figure, L and C letters alternate; each letter applies to every coordinate
        ' group after it until the next letter.
        myGeometryDrawing04.Geometry = Geometry.Parse("F1M12.9521,5.5166C12.9001,5.6936 12.8261,5.8376 12.7281,5.9536 12.6331,6.0686 12.5161,6.1556 12.3771,6.2156 12.2401,6.2726 12.0851,6.3036 11.9151,6.3036 11.7681,6.3036 11.6371,6.2786 11.5141,6.2296 11.3921,6.1796 11.2891,6.1126 11.1991,6.0266 11.1121,5.9406 11.0431,5.8416 10.9941,5.7246 10.9441,5.6096 10.9191,5.4856 10.9191,5.3516L10.9191,4.8556C10.9191,4.6896 10.9461,4.5376 10.9991,4.4006 11.0521,4.2646 11.1261,4.1466 11.2231,4.0486 11.3161,3.9506 11.4311,3.8736 11.5631,3.8196 11.6951,3.7666 11.8421,3.7386 12.0031,3.7386 12.1661,3.7386 12.3101,3.7666 12.4381,3.8196 12.5641,3.8736 12.6741,3.9516 12.7611,4.0536 12.8491,4.1556 12.9161,4.2786 12.9621,4.4216 13.0071,4.5656 13.0291,4.7266 13.0291,4.9076 13.0291,5.1366 13.0051,5.3396 12.9521,5.5166 M13.8881,4.2016C13.8221,3.9746 13.7211,3.7746 13.5851,3.6026 13.4481,3.4316 13.2731,3.2946 13.0591,3.1936 12.8481,3.0926 12.5951,3.0426 12.3001,3.0426 12.1371,3.0426 11.9871,3.0596 11.8521,3.0946 11.7171,3.1286 11.5941,3.1766 11.4831,3.2386 11.3721,3.2986 11.2711,3.3716 11.1831,3.4566 11.0961,3.5416 11.0141,3.6356 10.9431,3.7386L10.9281,3.7386 10.9281,0.9996 10.0001,0.9996 10.0001,6.9086 10.9281,6.9086 10.9281,6.4336 10.9431,6.4336C11.0021,6.5136 11.0691,6.5876 11.1441,6.6556 11.2191,6.7256 11.3041,6.7856 11.3981,6.8386 11.4931,6.8896 11.5991,6.9286 11.7171,6.9556 11.8321,6.9846 11.9611,6.9996 12.1021,6.9996 12.4081,6.9996 12.6781,6.9486 12.9121,6.8436 13.1451,6.7396 13.3421,6.5936 13.5031,6.4086 13.6621,6.2226 13.7801,6.0026 13.8631,5.7476 13.9451,5.4956 13.9851,5.2186 13.9851,4.9226 13.9851,4.6686 13.9531,4.4286 13.8881,4.2016")
        myDrawingGroup.Children.Add(myGeometryDrawing04)

        Dim myGeometryDrawing05 As New GeometryDrawing
        myGeometryDrawing05.Brush = ColorFromExadecimal("#FF00529C")
        ' The blue shape is added after both dark layers, so it covers them wherever they overlap.
        myGeometryDrawing05.Geometry = Geometry.Parse("F1M5.4785,3L8.9995,3 8.9995,2 5.4785,2C4.7245,2,4.1045,2.562,3.9995,3.288L3.9995,6 2.9995,5 2.9995,6.5 4.4995,8 5.9995,6.5 5.9995,5 4.9995,6 4.9995,3.394C5.0505,3.171,5.2405,3,5.4785,3")
        myDrawingGroup.Children.Add(myGeometryDrawing05)

        Dim myGeometryDrawing06 As New GeometryDrawing
        myGeometryDrawing06.Brush = ColorFromExadecimal("#FFF0EFF1")
        ' This near-white fill is added after both dark layers and lies inside the rectangle from
        ' the first dark layer, so where they overlap its color is the one that shows.
        myGeometryDrawing06.Geometry = Geometry.Parse("F1M6.623,10.0645C6.545,10.0465 6.459,10.0315 6.366,10.0175 6.273,10.0055 6.176,10.0005 6.074,10.0005 5.756,10.0005 5.469,10.0495 5.213,10.1505 4.957,10.2525 4.738,10.3925 4.559,10.5765 4.379,10.7585 4.24,10.9805 4.144,11.2385 4.048,11.4985 4,11.7865 4,12.1045 4,12.3755 4.044,12.6275 4.133,12.8605 4.222,13.0925 4.348,13.2945 4.514,13.4645 4.678,13.6345 4.878,13.7685 5.113,13.8645 5.348,13.9605 5.611,14.0075 5.904,14.0075 6.144,14.0075 6.355,13.9845 6.531,13.9395 6.707,13.8925 7,13.8315 7,13.7535L7,12.9815C7,13.0265 6.867,13.0685 6.792,13.1065 6.717,13.1445 6.639,13.1785 6.56,13.2075 6.481,13.2365 6.401,13.2585 6.322,13.2765 6.242,13.2935 6.163,13.3025 6.088,13.3025 5.901,13.3025 5.733,13.2725 5.586,13.2125 5.437,13.1535 5.312,13.0685 5.209,12.9595 5.105,12.8495 5.025,12.7155 4.971,12.5585 4.916,12.4005 4.889,12.2225 4.889,12.0255 4.889,11.8145 4.92,11.6275 4.982,11.4625 5.045,11.2985 5.131,11.1605 5.238,11.0485 5.348,10.9355 5.477,10.8515 5.625,10.7935 5.774,10.7345 5.934,10.7055 6.103,10.7055 6.275,10.7055 6.437,10.7325 6.586,10.7895 6.732,10.8445 7,10.9185 7,11.0105L7,10.1935C7,10.1715 6.902,10.1485 6.839,10.1275 6.775,10.1035 6.701,10.0845 6.623,10.0645")
        myDrawingGroup.Children.Add(myGeometryDrawing06)

        myDrawingBrush = New DrawingBrush()
        myDrawingBrush.Drawing = myDrawingGroup

        myRectangle = New Rectangle()
        myRectangle.Width = 16
        myRectangle.Height = 16
        myRectangle.Fill = myDrawingBrush

        myViewbox = New Viewbox()
        myViewbox.Width = 16
        myViewbox.Height = 16
        myViewbox.Child = myRectangle

        Return myViewbox

    End Function

    ''' <summary>
    ''' Builds nine layers with no transparent bounds square: a light (#FFF6F6F6) background first,
    ''' then five dark (#FF414141) layers, one blue (#FF00529C) layer and two near-white (#FFF0EFF1)
    ''' layers. Layers past the fourth are locals.
    ''' </summary>
    Public Shared Function IconoEdicionBuscarRemplazarTodo() As Viewbox

        myDrawingGroup = New DrawingGroup

        myGeometryDrawing01 = New GeometryDrawing
        myGeometryDrawing01.Brush = ColorFromExadecimal("#FFF6F6F6")
        ' Without a transparent square, the brush's bounds come from the union of all layers. This
        ' light layer already reaches x 0 to 16 and y 0 to 16, so the mapping onto the 16-by-16
        ' Rectangle is the same as in the other icons.
        myGeometryDrawing01.Geometry = Geometry.Parse("F1M5,6L5,4 7.156,4C7.143,4.035 7.121,4.065 7.109,4.102 7.037,4.338 7,4.593 7,4.857 7,5.135 7.044,5.4 7.13,5.648 7.173,5.772 7.229,5.889 7.293,6z M15.903,2.917C15.832,2.582 15.717,2.277 15.56,2.008 15.376,1.696 15.134,1.442 14.847,1.26 14.524,1.052 14.148,0.946 13.73,0.946L13.697,0.946 13.697,0 11,0 11,1.365C10.869,1.275 10.729,1.198 10.577,1.138 10.29,1.023 9.961,0.965 9.598,0.965 9.425,0.965 9.247,0.981 9.047,1.016 8.885,1.045 8.728,1.082 8.578,1.126 8.427,1.172 8.289,1.221 8.149,1.28 8.093,1.306 8.047,1.33 8,1.354L8,1 3.479,1C2.1,1,0.979,2.122,0.979,3.509L0.979,3.565 0,2.586 0,6.914 1.086,8 0,8 0,16 12,16 12,14 14,14 14,6.927C14.253,6.88 14.495,6.807 14.707,6.678 15.016,6.492 15.275,6.235 15.478,5.916 15.658,5.635 15.794,5.305 15.882,4.932 15.96,4.597 16,4.236 16,3.861 16,3.54 15.968,3.223 15.903,2.917")
        myDrawingGroup.Children.Add(myGeometryDrawing01)
        myGeometryDrawing02 = New GeometryDrawing
        myGeometryDrawing02.Brush = ColorFromExadecimal("#FF414141")
        ' A closed L-shaped outline spanning x 5 to 13 and y 7 to 13, one unit thick along y 7 to
        ' 8 and along x 12 to 13.
        myGeometryDrawing02.Geometry = Geometry.Parse("F1M5,8L12,8 12,13 13,13 13,7 5,7z")
        myDrawingGroup.Children.Add(myGeometryDrawing02)
        myGeometryDrawing03 = New GeometryDrawing
        myGeometryDrawing03.Brush = ColorFromExadecimal("#FF414141")
        myGeometryDrawing03.Geometry = Geometry.Parse("F1M10.1836,4.3809C10.1836,4.5119 10.1626,4.6329 10.1246,4.7459 10.0866,4.8579 10.0326,4.9569 9.9596,5.0409 9.8876,5.1249 9.8026,5.1919 9.7046,5.2399 9.6036,5.2889 9.4916,5.3129 9.3676,5.3129 9.2776,5.3129 9.1976,5.2989 9.1246,5.2719 9.0516,5.2439 8.9906,5.2069 8.9396,5.1579 8.8896,5.1109 8.8506,5.0529 8.8236,4.9859 8.7956,4.9179 8.7826,4.8459 8.7826,4.7679 8.7826,4.6819 8.7916,4.6039 8.8096,4.5349 8.8276,4.4669 8.8606,4.4079 8.9076,4.3559 8.9546,4.3029 9.0196,4.2579 9.1026,4.2229 9.1856,4.1899 9.2916,4.1619 9.4226,4.1449L10.1836,4.0349z M10.6296,2.3609C10.5186,2.2329 10.3766,2.1339 10.2056,2.0669 10.0356,1.9989 9.8316,1.9649 9.5976,1.9649 9.4786,1.9649 9.3566,1.9769 9.2296,1.9989 9.1036,2.0219 8.9816,2.0489 8.8676,2.0839 8.7536,2.1179 8.6506,2.1539 8.5576,2.1929 8.4656,2.2349 8.3956,2.2719 8.3446,2.3069L8.3446,3.0739C8.5026,2.9429 8.6856,2.8399 8.8886,2.7619 9.0926,2.6839 9.3016,2.6449 9.5156,2.6449 9.7286,2.6449 9.8926,2.7069 10.0096,2.8299 10.1256,2.9549 10.1836,3.1539 10.1836,3.4299L9.1536,3.5839C8.9496,3.6109 8.7746,3.6619 8.6276,3.7359 8.4826,3.8109 8.3636,3.9019 8.2706,4.0159 8.1766,4.1269 8.1096,4.2539 8.0656,4.3969 8.0216,4.5389 7.9996,4.6939 7.9996,4.8579 7.9996,5.0269 8.0256,5.1799 8.0746,5.3199 8.1226,5.4609 8.1956,5.5799 8.2896,5.6819 8.3826,5.7809 8.4996,5.8599 8.6416,5.9159 8.7816,5.9729 8.9396,5.9999 9.1206,5.9999 9.3496,5.9999 9.5506,5.9469 9.7236,5.8399 9.8966,5.7349 10.0426,5.5799 10.1626,5.3769L10.1766,5.3769 10.1766,5.9059 10.9616,5.9059 10.9616,3.4689C10.9616,3.2309 10.9346,3.0179 10.8786,2.8319 10.8246,2.6489 10.7406,2.4899 10.6296,2.3609")
        myDrawingGroup.Children.Add(myGeometryDrawing03)
        myGeometryDrawing04 = New GeometryDrawing
        myGeometryDrawing04.Brush = ColorFromExadecimal("#FF414141")
        myGeometryDrawing04.Geometry = Geometry.Parse("F1M3.1406,12.2573C3.0576,12.2923 2.9936,12.3373 2.9456,12.3903 2.8986,12.4433 2.8656,12.5013 2.8476,12.5703 2.8296,12.6383 2.8206,12.7163 2.8206,12.8023 2.8206,12.8803 2.8336,12.9523 2.8616,13.0213 2.8886,13.0873 2.9276,13.1463 2.9776,13.1933 3.0286,13.2413 3.0896,13.2783 3.1626,13.3063 3.2356,13.3333 3.3156,13.3473 3.4056,13.3473 3.5296,13.3473 3.6416,13.3233 3.7426,13.2753 3.8406,13.2263 3.9256,13.1593 3.9976,13.0753 4.0706,12.9913 4.1246,12.8923 4.1626,12.7803 4.2016,12.6673 4.2216,12.5463 4.2216,12.4153L4.2216,12.0693 3.4606,12.1793C3.3296,12.1963,3.2236,12.2243,3.1406,12.2573")
        myDrawingGroup.Children.Add(myGeometryDrawing04)

        Dim myGeometryDrawing05 As New GeometryDrawing
        myGeometryDrawing05.Brush = ColorFromExadecimal("#FF414141")
        ' Three figures: two curved ones and a 10-by-6 rectangle from (1, 8.9999) to (11,
        ' 14.9999). A final move with no segments follows and adds no area.
        myGeometryDrawing05.Geometry = Geometry.Parse("F1M10,11.0029C9.873,10.9109 9.735,10.8369 9.587,10.7809 9.44,10.7249 9.28,10.6969 9.107,10.6969 8.937,10.6969 8.778,10.7259 8.629,10.7849 8.48,10.8429 8.352,10.9279 8.243,11.0409 8.134,11.1519 8.049,11.2909 7.986,11.4549 7.924,11.6189 7.892,11.8069 7.892,12.0179 7.892,12.2149 7.92,12.3919 7.975,12.5499 8.03,12.7079 8.109,12.8419 8.213,12.9509 8.316,13.0609 8.442,13.1459 8.59,13.2049 8.737,13.2649 8.905,13.2949 9.092,13.2949 9.167,13.2949 9.245,13.2859 9.325,13.2689 9.405,13.2509 9.484,13.2279 9.563,13.1989 9.642,13.1709 9.719,13.1369 9.794,13.0989 9.869,13.0599 9.937,13.0189 10,12.9739L10,13.7459C9.865,13.8229 9.709,13.8849 9.533,13.9309 9.357,13.9769 9.149,13.9999 8.908,13.9999 8.616,13.9999 8.352,13.9519 8.117,13.8569 7.882,13.7609 7.682,13.6279 7.517,13.4569 7.352,13.2869 7.226,13.0849 7.137,12.8529 7.048,12.6199 7.003,12.3679 7.003,12.0969 7.003,11.7779 7.052,11.4899 7.148,11.2309 7.244,10.9719 7.382,10.7509 7.562,10.5679 7.742,10.3849 7.96,10.2439 8.217,10.1429 8.473,10.0419 8.76,9.9919 9.078,9.9919 9.18,9.9919 9.277,9.9979 9.37,10.0099 9.463,10.0229 9.548,10.0389 9.627,10.0569 9.706,10.0759 9.777,10.0959 9.841,10.1189 9.904,10.1409 9.958,10.1639 10,10.1859z M5,13.9409L4.215,13.9409 4.215,13.4119 4.201,13.4119C4.081,13.6149 3.935,13.7689 3.762,13.8749 3.589,13.9819 3.388,14.0349 3.158,14.0349 2.978,14.0349 2.819,14.0069 2.68,13.9509 2.538,13.8939 2.421,13.8159 2.328,13.7159 2.233,13.6149 2.161,13.4959 2.112,13.3549 2.063,13.2139 2.038,13.0619 2.038,12.8919 2.038,12.7279 2.06,12.5739 2.104,12.4309 2.147,12.2889 2.215,12.1619 2.309,12.0499 2.401,11.9369 2.521,11.8449 2.666,11.7709 2.812,11.6969 2.987,11.6459 3.191,11.6189L4.222,11.4639C4.222,11.1889 4.164,10.9899 4.048,10.8649 3.931,10.7419 3.767,10.6789 3.554,10.6789 3.34,10.6789 3.131,10.7179 2.927,10.7959 2.724,10.8749 2.541,10.9779 2.383,11.1089L2.383,10.3409C2.434,10.3059 2.504,10.2689 2.596,10.2279 2.688,10.1889 2.792,10.1519 2.905,10.1179 3.02,10.0839 3.142,10.0569 3.268,10.0329 3.395,10.0119 3.517,9.9999 3.636,9.9999 3.87,9.9999 4.073,10.0329 4.244,10.1019 4.415,10.1689 4.557,10.2669 4.668,10.3959 4.778,10.5249 4.862,10.6829 4.917,10.8669 4.973,11.0519 5,11.2649 5,11.5029z M1,14.9999L11,14.9999 11,8.9999 1,8.9999z M1,8.9999")
        myDrawingGroup.Children.Add(myGeometryDrawing05)

        Dim myGeometryDrawing06 As New GeometryDrawing
        myGeometryDrawing06.Brush = ColorFromExadecimal("#FF414141")
        myGeometryDrawing06.Geometry = Geometry.Parse("F1M14.2217,4.4687C14.1827,4.6487 14.1267,4.7967 14.0537,4.9137 13.9817,5.0317 13.8937,5.1207 13.7897,5.1797 13.6857,5.2397 13.5707,5.2717 13.4407,5.2717 13.3327,5.2717 13.2317,5.2457 13.1397,5.1957 13.0487,5.1467 12.9697,5.0757 12.9027,4.9887 12.8357,4.9027 12.7847,4.7987 12.7477,4.6817 12.7107,4.5647 12.6917,4.4377 12.6917,4.3007L12.6917,3.7947C12.6917,3.6247 12.7117,3.4687 12.7517,3.3297 12.7917,3.1917 12.8477,3.0727 12.9197,2.9707 12.9927,2.8707 13.0757,2.7927 13.1767,2.7387 13.2767,2.6837 13.3867,2.6557 13.5077,2.6557 13.6297,2.6557 13.7397,2.6837 13.8347,2.7387 13.9307,2.7927 14.0117,2.8727 14.0787,2.9767 14.1457,3.0817 14.1957,3.2067 14.2297,3.3537 14.2637,3.4997 14.2817,3.6637 14.2817,3.8477 14.2817,4.0817 14.2617,4.2887 14.2217,4.4687 M14.9257,3.1267C14.8757,2.8947 14.8007,2.6917 14.6987,2.5157 14.5947,2.3397 14.4627,2.2007 14.3037,2.0997 14.1437,1.9967 13.9517,1.9467 13.7307,1.9467 13.6077,1.9467 13.4957,1.9637 13.3947,1.9987 13.2917,2.0337 13.2007,2.0827 13.1167,2.1447 13.0327,2.2067 12.9577,2.2807 12.8907,2.3667 12.8257,2.4547 12.7637,2.5507 12.7097,2.6557L12.6977,2.6557 12.6977,0.9997 11.9997,0.9997 11.9997,5.8867 12.6977,5.8867 12.6977,5.4027 12.7097,5.4027C12.7537,5.4847 12.8047,5.5607 12.8617,5.6307 12.9177,5.7007 12.9807,5.7637 13.0527,5.8167 13.1237,5.8687 13.2037,5.9077 13.2907,5.9377 13.3787,5.9667 13.4767,5.9807 13.5827,5.9807 13.8137,5.9807 14.0167,5.9277 14.1927,5.8207 14.3677,5.7147 14.5157,5.5667 14.6357,5.3767 14.7557,5.1897 14.8467,4.9647 14.9087,4.7047 14.9687,4.4457 14.9997,4.1657 14.9997,3.8617 14.9997,3.6037 14.9747,3.3597 14.9257,3.1267")
        myDrawingGroup.Children.Add(myGeometryDrawing06)

        Dim myGeometryDrawing07 As New GeometryDrawing
        myGeometryDrawing07.Brush = ColorFromExadecimal("#FF00529C")
        ' The blue shape is drawn after all the dark layers but before the two near-white ones.
        myGeometryDrawing07.Geometry = Geometry.Parse("F1M1.9785,3.5L1.9995,6 0.9995,5 0.9995,6.5 2.4995,8 3.9995,6.5 3.9995,5 2.9995,6 2.9785,3.5C2.9785,3.225,3.2035,3,3.4785,3L6.9995,3 6.9995,2 3.4785,2C2.6515,2,1.9785,2.673,1.9785,3.5")
        myDrawingGroup.Children.Add(myGeometryDrawing07)

        Dim myGeometryDrawing08 As New GeometryDrawing
        myGeometryDrawing08.Brush = ColorFromExadecimal("#FFF0EFF1")
        ' Both near-white layers come last, so they paint over any dark pixels they overlap; their
        ' outlines closely follow curved figures drawn in the dark layers.
        myGeometryDrawing08.Geometry = Geometry.Parse("F1M4.2217,12.4155C4.2217,12.5465 4.2007,12.6675 4.1627,12.7805 4.1247,12.8925 4.0707,12.9915 3.9977,13.0755 3.9257,13.1595 3.8407,13.2265 3.7427,13.2745 3.6417,13.3235 3.5297,13.3475 3.4057,13.3475 3.3157,13.3475 3.2357,13.3335 3.1627,13.3065 3.0897,13.2785 3.0287,13.2415 2.9777,13.1925 2.9277,13.1455 2.8887,13.0875 2.8617,13.0205 2.8337,12.9525 2.8207,12.8805 2.8207,12.8025 2.8207,12.7165 2.8297,12.6385 2.8477,12.5695 2.8657,12.5015 2.8987,12.4425 2.9457,12.3905 2.9927,12.3375 3.0577,12.2925 3.1407,12.2575 3.2237,12.2245 3.3297,12.1965 3.4607,12.1795L4.2217,12.0695z M4.6677,10.3955C4.5567,10.2675 4.4147,10.1685 4.2437,10.1015 4.0737,10.0335 3.8697,9.9995 3.6357,9.9995 3.5167,9.9995 3.3947,10.0115 3.2677,10.0335 3.1417,10.0565 3.0197,10.0835 2.9057,10.1185 2.7917,10.1525 2.6887,10.1885 2.5957,10.2275 2.5037,10.2695 2.4337,10.3065 2.3827,10.3415L2.3827,11.1085C2.5407,10.9775 2.7237,10.8745 2.9267,10.7965 3.1307,10.7185 3.3397,10.6795 3.5537,10.6795 3.7667,10.6795 3.9307,10.7415 4.0477,10.8645 4.1637,10.9895 4.2217,11.1885 4.2217,11.4645L3.1917,11.6185C2.9877,11.6455 2.8127,11.6965 2.6657,11.7705 2.5207,11.8455 2.4017,11.9365 2.3087,12.0505 2.2147,12.1615 2.1477,12.2885 2.1037,12.4315 2.0597,12.5735 2.0377,12.7285 2.0377,12.8925 2.0377,13.0615 2.0637,13.2145 2.1127,13.3545 2.1607,13.4955 2.2337,13.6145 2.3277,13.7165 2.4207,13.8155 2.5377,13.8945 2.6797,13.9505 2.8197,14.0075 2.9777,14.0345 3.1587,14.0345 3.3877,14.0345 3.5887,13.9815 3.7617,13.8745 3.9347,13.7695 4.0807,13.6145 4.2007,13.4115L4.2147,13.4115 4.2147,13.9405 4.9997,13.9405 4.9997,11.5035C4.9997,11.2655 4.9727,11.0525 4.9167,10.8665 4.8627,10.6835 4.7787,10.5245 4.6677,10.3955")
        myDrawingGroup.Children.Add(myGeometryDrawing08)

        Dim myGeometryDrawing09 As New GeometryDrawing
        myGeometryDrawing09.Brush = ColorFromExadecimal("#FFF0EFF1")
        myGeometryDrawing09.Geometry = Geometry.Parse("F1M9.627,10.0571C9.548,10.0381 9.463,10.0231 9.37,10.0101 9.277,9.9981 9.18,9.9921 9.078,9.9921 8.76,9.9921 8.473,10.0421 8.217,10.1431 7.96,10.2441 7.742,10.3851 7.563,10.5681 7.382,10.7511 7.244,10.9721 7.148,11.2311 7.052,11.4901 7.003,11.7781 7.003,12.0971 7.003,12.3681 7.048,12.6201 7.137,12.8521 7.226,13.0851 7.352,13.2861 7.517,13.4571 7.682,13.6271 7.882,13.7611 8.117,13.8561 8.352,13.9521 8.616,14.0001 8.908,14.0001 9.149,14.0001 9.357,13.9771 9.533,13.9311 9.71,13.8851 9.865,13.8231 10,13.7461L10,12.9741C9.938,13.0181 9.869,13.0601 9.794,13.0991 9.719,13.1371 9.642,13.1711 9.563,13.1991 9.484,13.2281 9.405,13.2511 9.325,13.2681 9.245,13.2861 9.167,13.2941 9.092,13.2941 8.905,13.2941 8.737,13.2651 8.59,13.2051 8.442,13.1451 8.316,13.0601 8.213,12.9511 8.109,12.8421 8.03,12.7081 7.975,12.5501 7.92,12.3921 7.892,12.2151 7.892,12.0181 7.892,11.8071 7.924,11.6191 7.986,11.4541 8.049,11.2901 8.134,11.1521 8.243,11.0401 8.352,10.9281 8.481,10.8431 8.629,10.7851 8.778,10.7261 8.938,10.6971 9.107,10.6971 9.28,10.6971 9.44,10.7251 9.587,10.7811 9.735,10.8371 9.873,10.9111 10,11.0031L10,10.1851C9.958,10.1631 9.904,10.1411 9.841,10.1191 9.777,10.0961 9.706,10.0761 9.627,10.0571")
        myDrawingGroup.Children.Add(myGeometryDrawing09)

        myDrawingBrush = New DrawingBrush()
        myDrawingBrush.Drawing = myDrawingGroup

        myRectangle = New Rectangle()
        myRectangle.Width = 16
        myRectangle.Height = 16
        myRectangle.Fill = myDrawingBrush

        myViewbox = New Viewbox()
        myViewbox.Width = 16
        myViewbox.Height = 16
        myViewbox.Child = myRectangle

        Return myViewbox

    End Function

    ''' <summary>
    ''' Builds its icon from Path shapes instead of a DrawingBrush. Each Path's Data is a parsed
    ''' geometry in absolute 16-by-16 coordinates, the Paths are grouped into Canvas panels, and the
    ''' panels are stacked in a 16-by-16 Canvas inside the Viewbox. Later children paint over
    ''' earlier ones, both within a Canvas and between the panels.
    ''' </summary>
    Public Shared Function IconoEdicionSeleccionarTodo() As Viewbox

        Dim myPath01 As New Path
        ' A Path with no Canvas.Left or Canvas.Top set sits at the Canvas origin, so its geometry
        ' coordinates are used as they are.
        myPath01.Fill = ColorFromExadecimal("#FFF6F6F6")
        ' H0 and V0 walk to (0, 16) and (0, 0), the lowercase h16 moves 16 right to (16, 0), and
        ' V16 returns to the start, covering the whole square.
        myPath01.Data = Geometry.Parse("M16,16H0V0h16V16z")

        ' This Canvas gets an explicit 16-by-16 size. Panels without one, like myCanvas02 below,
        ' measure as zero but still draw their children, because a Canvas does not clip them by
        ' default.
        Dim myCanvas01 As New Canvas
        myCanvas01.Height = 16
        myCanvas01.Width = 16
        myCanvas01.Children.Add(myPath01)

        Dim myPath02 As New Path
        ' This full square, drawn after the first one, covers it entirely, so the visible backdrop
        ' color is #FFEEEEF2.
        myPath02.Fill = ColorFromExadecimal("#FFEEEEF2")
        myPath02.Data = Geometry.Parse("M0,0h16v16H0V0z")
        Dim myCanvas02 As New Canvas
        myCanvas02.Children.Add(myPath02)

        Dim myPath03 As New Path
        myPath03.Fill = ColorFromExadecimal("#FFF0EFF1")
        ' Four 2-by-2 squares with their top-left corners at (3, 3), (11, 3), (11, 11) and (3,
        ' 11).
        myPath03.Data = Geometry.Parse("M5,5H3V3h2V5z M13,3h-2v2h2V3z M13,11h-2v2h2V11z M5,11H3v2h2V11z")
        Dim myCanvas03 As New Canvas
        ' myPath03 goes into myCanvas02 after myPath02, so its four small squares land on top of
        ' the backdrop.
        myCanvas02.Children.Add(myPath03)

        Dim myPath04 As New Path
        myPath04.Fill = ColorFromExadecimal("#FF00539C")
        ' Each blue path is a 6-by-6 square with a 2-by-2 square inside. These strings have no F
        ' prefix, so the geometry uses the EvenOdd rule, and each inner square becomes a hole
        ' lined up with one of the lighter squares of myPath03.
        myPath04.Data = Geometry.Parse("M9,15h6V9H9V15z M11,11h2v2h-2V11z")
        Dim myPath05 As New Path
        myPath05.Fill = ColorFromExadecimal("#FF00539C")
        myPath05.Data = Geometry.Parse("M1,7h6V1H1V7z M3,3h2v2H3V3z")
        Dim myPath06 As New Path
        myPath06.Fill = ColorFromExadecimal("#FF00539C")
        myPath06.Data = Geometry.Parse("M1,15h6V9H1V15z M3,11h2v2H3V11z")
        Dim myPath07 As New Path
        myPath07.Fill = ColorFromExadecimal("#FF00539C")
        myPath07.Data = Geometry.Parse("M9,1v6h6V1H9z M13,5h-2V3h2V5z")
        Dim myCanvas04 As New Canvas
        myCanvas04.Children.Add(myPath04)
        myCanvas04.Children.Add(myPath05)
        myCanvas04.Children.Add(myPath06)
        myCanvas04.Children.Add(myPath07)

        ' Children are added back to front, so the backdrop panels go first and the blue frames
        ' last.
        Dim finalCanvas As New Canvas
        finalCanvas.Height = 16
        finalCanvas.Width = 16
        finalCanvas.Children.Add(myCanvas01)
        finalCanvas.Children.Add(myCanvas02)
        finalCanvas.Children.Add(myCanvas03)
        finalCanvas.Children.Add(myCanvas04)

        ' Only the Viewbox field is reused here; the Paths and Canvases are locals, so nothing
        ' from an earlier icon call is involved.
        myViewbox = New Viewbox
        myViewbox.Width = 16
        myViewbox.Height = 16
        myViewbox.Child = finalCanvas

        Return myViewbox

    End Function

    ''' <summary>
    ''' Uses the same Path-and-Canvas approach as IconoEdicionSeleccionarTodo, with black square
    ''' frames instead of blue ones. The panel myCanvas04 stacks two light full squares, the black
    ''' frames, and light inner squares, in that order.
    ''' </summary>
    Public Shared Function IconoEdicionNoSeleccionarNada() As Viewbox

        Dim myPath01 As New Path
        myPath01.Fill = ColorFromExadecimal("#FFF6F6F6")
        myPath01.Data = Geometry.Parse("M16,16H0V0h16V16z")

        Dim myCanvas01 As New Canvas
        myCanvas01.Height = 16
        myCanvas01.Width = 16
        myCanvas01.Children.Add(myPath01)

        Dim myPath02 As New Path
        myPath02.Fill = ColorFromExadecimal("#FFEEEEF2")
        myPath02.Data = Geometry.Parse("M0,0h16v16H0V0z")
        Dim myCanvas02 As New Canvas
        myCanvas02.Children.Add(myPath02)

        Dim myPath03 As New Path
        myPath03.Fill = ColorFromExadecimal("#FFF6F6F6")
        ' Spaces separate the numbers here; path syntax accepts them in place of commas, so this
        ' is another full 16-by-16 square.
        myPath03.Data = Geometry.Parse("M16 16h-16v-16h16v16z")
        Dim myPath04 As New Path
        myPath04.Fill = ColorFromExadecimal("#FFF6F6F6")
        myPath04.Data = Geometry.Parse("M0 0h16v16h-16v-16z")

        Dim myPath05 As New Path
        myPath05.Fill = ColorFromExadecimal("#FF000000")
        ' Lowercase m after z starts the next figure relative to the point the previous figure
        ' closed at. The first frame closes at (1, 1), m5 5 starts its 4-by-4 inner square at (6,
        ' 6), and after that closes, m3 3 moves to (9, 9) for the next 6-by-6 frame. Under EvenOdd
        ' each inner square is a hole, leaving one-unit-wide black frames.
        myPath05.Data = Geometry.Parse("M1 1v6h6v-6h-6zm5 5h-4v-4h4v4zm3 3v6h6v-6h-6zm5 5h-4v-4h4v4zm-5-13v6h6v-6h-6zm5 5h-4v-4h4v4zm-13 3v6h6v-6h-6zm5 5h-4v-4h4v4z")
        Dim myPath06 As New Path
        myPath06.Fill = ColorFromExadecimal("#FFF6F6F6")
        ' These four 4-by-4 light squares cover x and y ranges of 2 to 6 and 10 to 14, exactly the
        ' holes of the black frames, and are added after the frames.
        myPath06.Data = Geometry.Parse("M6 6h-4v-4h4v4zm8 8h-4v-4h4v4zm0-8h-4v-4h4v4zm-8 8h-4v-4h4v4z")

        ' Unlike myCanvas02, this panel gets its own 16-by-16 size. Its first two paths are full
        ' light squares that hide the #FFEEEEF2 backdrop of myCanvas02 beneath them.
        Dim myCanvas04 As New Canvas
        myCanvas04.Height = 16
        myCanvas04.Width = 16

        myCanvas04.Children.Add(myPath03)
        myCanvas04.Children.Add(myPath04)
        myCanvas04.Children.Add(myPath05)
        myCanvas04.Children.Add(myPath06)

        ' Only three panels go into the final Canvas, and their order makes myCanvas04 the
        ' topmost.
        Dim finalCanvas As New Canvas
        finalCanvas.Height = 16
        finalCanvas.Width = 16
        finalCanvas.Children.Add(myCanvas01)
        finalCanvas.Children.Add(myCanvas02)
        finalCanvas.Children.Add(myCanvas04)

        myViewbox = New Viewbox
        myViewbox.Width = 16
        myViewbox.Height = 16
        myViewbox.Child = finalCanvas

        Return myViewbox

    End Function

#End Region

End Class
