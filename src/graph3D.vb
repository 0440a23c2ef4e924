' Draws a grid of heights as a coloured 3D surface inside a box of axes, and shows it in a
' PictureBox. The constructor stores the X, Y and Z arrays, fills a blue-to-red colour table and
' calls Set_viewport_angle. That routine builds or resets the grid points, colours them by height,
' centres and scales them so all three ranges match the x range, builds the axis box and labels,
' and rotates both. GraphicsViewPort maps the rotated world coordinates onto a bitmap and hands it
' to the PictureBox. Draw paints the back axis, the surface, two cursors and the front axis in
' that order, while IncZ edits one height in place and recolours every point.
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging

Public Class graph3D
    Private viewport As GraphicsViewPort
    ''' <summary>
    ''' Grid points stored row by row, X_Array.Length per row; 257 slots, so a 16 by 16 grid fits
    ''' and unused slots stay Nothing, which every loop skips.
    ''' </summary>
    Private points(0 To 16 * 16) As PointClass
    Private pointCount As Integer = 0
    ''' <summary>
    ''' Colour table indexed by scaled height; the constructor fills slots 0 to 16.
    ''' </summary>
    Private gradientColors(0 To 19) As Color
    ''' <summary>
    ''' Set to 16 by the constructor; it is both the scale for mapping height to a colour index and,
    ''' minus one, the upper clamp on that index.
    ''' </summary>
    Private colorCount As Integer = 0
    ''' <summary>
    ''' Labels and their anchor points share one index: first one per grid row (y values), then one
    ''' per column (x values), then eleven z values, then the three axis titles; DrawAxis relies on
    ''' that order.
    ''' </summary>
    Private axisLabels(0 To 48) As String
    Private axisLabelPoints(0 To 48) As PointClass
    ''' <summary>
    ''' Slots 0 to 7 are the box corners (0 to 3 at the bottom, 4 to 7 at the top), then tick marks
    ''' as start/end pairs; a 16 by 16 grid gives 16 + 16 + 11 = 43 pairs, filling slots 8 to 93
    ''' exactly.
    ''' </summary>
    Private axisPoints(0 To 93) As PointClass
    ''' <summary>
    ''' Ranges of the unscaled map values, used for colouring and for the numbers on the labels.
    ''' </summary>
    Private extentValues As Extent
    ''' <summary>
    ''' Ranges after centring and scaling but before rotation; they place the axis box and size the
    ''' viewport.
    ''' </summary>
    Private extents As Extent
    ''' <summary>
    ''' False until the constructor finishes; while it is False, Set_viewport_angle builds the
    ''' points from the arrays and Draw returns at once.
    ''' </summary>
    Private initialized As Boolean = False
    ''' <summary>
    ''' Unit step along the map's height axis, carried through the same scaling and rotations as the
    ''' points so IncZ can move a point straight up in the rotated view.
    ''' </summary>
    Private yVec As PointClass
    ''' <summary>
    ''' Grid column and row of the red cursor; they also pick which x and y labels DrawAxis shows in
    ''' red.
    ''' </summary>
    Private cursorX As Double = 0
    Private cursorY As Double = 0
    ''' <summary>
    ''' Blue cursor position; the constructor sets it to 0, 0.
    ''' </summary>
    Private cursorX2 As Double = 5
    Private cursorY2 As Double = 5
    ''' <summary>
    ''' Axis values and heights from the caller; X_Array.Length also serves as the row length when
    ''' indexing points and Z_Array.
    ''' </summary>
    Private X_Array() As Integer
    Private Y_Array() As Integer
    Private Z_Array() As Integer
    Private xLabelText, yLabelText, zLabelText As String


    ''' <summary>
    ''' A 3D point with a colour and the map coordinates it started from. Scale, Rotate and
    ''' Translate each return a new point and leave the receiver unchanged, copying the originals
    ''' across so Reset, colouring and labels still see the map values.
    ''' </summary>
    Public Class PointClass
        Public x As Double = 0
        Public y As Double = 0
        Public z As Double = 0
        Public originalX As Double
        Public originalY As Double
        Public originalZ As Double
        Public pointColor As Color = Color.FromArgb(255, 255, 255)

        Public Sub New()
            ' do nothing.
        End Sub

        ''' <summary>
        ''' The only constructor that records the originals; points built from the input arrays come
        ''' from here.
        ''' </summary>
        Public Sub New(ByVal x As Double, ByVal y As Double, ByVal z As Double)
            Me.x = x
            Me.y = y
            Me.z = z
            originalX = x
            originalY = y
            originalZ = z
        End Sub

        ''' <summary>
        ''' Leaves originalX, originalY and originalZ at zero, which is why each transform copies
        ''' them onto its result afterwards.
        ''' </summary>
        Public Sub New(ByVal x As Double, ByVal y As Double, ByVal z As Double, ByVal pointColor As Color)
            Me.x = x
            Me.y = y
            Me.z = z
            Me.pointColor = pointColor
        End Sub

        ''' <summary>
        ''' Puts the point back at its map coordinates; Set_viewport_angle uses this to start again
        ''' from the unrotated grid, including any height changed by IncZ.
        ''' </summary>
        Public Sub Reset()
            x = originalX
            y = originalY
            z = originalZ
        End Sub

        Public Sub SetColor(ByVal pointColor As Color)
            Me.pointColor = pointColor
        End Sub

        ''' <summary>
        ''' Multiplies each coordinate by its own factor; the colour and originals carry over
        ''' unchanged.
        ''' </summary>
        Public Function Scale(ByVal xScale As Double, ByVal yScale As Double, ByVal zScale As Double)
            Dim result As New PointClass(x * xScale, y * yScale, z * zScale, pointColor)
            result.originalX = originalX
            result.originalY = originalY
            result.originalZ = originalZ
            Return result
        End Function

        ''' <summary>
        ''' Angles are in radians and are applied about x, then y, then z; an angle of exactly zero
        ''' skips that axis. Example: rotating (1, 0, 0) by π/2 about z gives x = cos(π/2) ≈ 0 and y
        ''' = sin(π/2) = 1, so the point ends near (0, 1, 0).
        ''' </summary>
        Public Function Rotate(ByVal xRot As Double, ByVal yRot As Double, ByVal zRot As Double)
            ' create a new PointClass which will be the result of the rotation.
            Dim result As New PointClass(x, y, z, pointColor)
            result.originalX = originalX
            result.originalY = originalY
            result.originalZ = originalZ

            ' create the Rotation Matrices for each axis
            ' rotate our point using the x-axis
            If (xRot <> 0) Then
                ' Holds the old z, which the new y still needs after z is overwritten on the next
                ' line.
                Dim prvY = result.z
                result.z = (result.z * Math.Cos(xRot) - result.y * Math.Sin(xRot))
                result.y = (prvY * Math.Sin(xRot) + result.y * Math.Cos(xRot))
            End If

            ' rotate our point using the y-axis
            If (yRot <> 0) Then
                ' The old x is kept because the new z is computed from it after x changes; the
                ' z-axis block below does the same for y.
                Dim prvX = result.x
                result.x = result.x * Math.Cos(yRot) - result.z * Math.Sin(yRot)
                result.z = prvX * Math.Sin(yRot) + result.z * Math.Cos(yRot)
            End If

            ' rotate our point using the z-axis
            If (zRot <> 0) Then
                Dim prvX = result.x
                result.x = (result.x * Math.Cos(zRot) - result.y * Math.Sin(zRot))
                result.y = (prvX * Math.Sin(zRot) + result.y * Math.Cos(zRot))
            End If

            Return result
        End Function

        ''' <summary>
        ''' Offsets are Integers, so a fractional offset from a caller is rounded to a whole number
        ''' before it is added; VB rounds halves to even, so -2.5 becomes -2.
        ''' </summary>
        Public Function Translate(ByVal xTrans As Integer, ByVal yTrans As Integer, ByVal zTrans As Integer)
            ' create a new PointClass which will be the result of the Translation.
            Dim result As New PointClass(x + xTrans, y + yTrans, z + zTrans, pointColor)
            result.originalX = originalX
            result.originalY = originalY
            result.originalZ = originalZ
            Return result
        End Function
    End Class

    ''' <summary>
    ''' Bounding ranges; the min fields start at 999999 and the max fields at -999999 so the first
    ''' point within that range replaces them. width is the x range, breadth the y range and height
    ''' the z range.
    ''' </summary>
    Public Class Extent
        Public minX As Double = 999999
        Public minY As Double = 999999
        Public minZ As Double = 999999
        Public maxX As Double = -999999
        Public maxY As Double = -999999
        Public maxZ As Double = -999999
        Public width As Double
        Public height As Double
        Public breadth As Double
    End Class

    ''' <summary>
    ''' Maps a world rectangle onto the PictureBox size and draws into a bitmap that SwapBuffers
    ''' hands to the PictureBox. Every drawing call takes world coordinates and passes them through
    ''' Transform.
    ''' </summary>
    Public Class GraphicsViewPort
        Public minX As Integer
        Public maxX As Integer
        Public minY As Integer
        Public maxY As Integer
        Public width As Integer
        Public height As Integer
        ''' <summary>
        ''' World spans of the viewport; graph3D passes minY above maxY, so height2 is negative and
        ''' y is flipped, putting larger values higher on screen.
        ''' </summary>
        Private width2 As Integer
        Private height2 As Integer
        Private g As Graphics
        Dim picturebox As PictureBox
        Dim bm As Bitmap
        ''' <summary>
        ''' Reused for every triangle rather than allocated per call.
        ''' </summary>
        Private points(2) As Point
        Private path As New GraphicsPath()
        Private pthGrBrush As PathGradientBrush

        Public Sub New(ByVal minX As Integer, ByVal minY As Integer, ByVal maxX As Integer, ByVal maxY As Integer, ByVal width As Integer, ByVal height As Integer, ByRef picturebox As PictureBox)
            Me.picturebox = picturebox
            ' The bitmap is a fixed 1000 by 1000 pixels; drawing outside that area is clipped.
            bm = New Bitmap(1000, 1000)
            g = Graphics.FromImage(bm)
            Me.minX = minX
            Me.maxX = maxX
            Me.minY = minY
            Me.maxY = maxY
            Me.width = width
            Me.height = height
            width2 = maxX - minX
            height2 = maxY - minY
        End Sub

        ''' <summary>
        ''' Inputs are Integers, so callers' world coordinates are rounded first. Example: minX
        ''' -150, maxX 150 and width 600 map x = 0 to 150 / 300 * 600 = 300; with minY 150, maxY
        ''' -150 and height 400, y = 150 maps to 0 (top) and y = -150 to 400. z passes through
        ''' unchanged.
        ''' </summary>
        Public Function Transform(ByVal x As Integer, ByVal y As Integer, ByVal z As Integer)
            Dim result As New PointClass

            ' transform  the onscreen coordinates to graphics view coordinates.
            result.x = (x - minX) / width2 * width
            result.y = (y - minY) / height2 * height
            result.z = z

            Return result
        End Function

        ''' <summary>
        ''' Paints only the PictureBox-sized area, which is the area Transform maps onto.
        ''' </summary>
        Public Sub Clear()
            g.FillRectangle(Brushes.White, 0, 0, width, height)
        End Sub

        ''' <summary>
        ''' The same bitmap is shown each time; Refresh forces an immediate repaint.
        ''' </summary>
        Public Sub SwapBuffers()
            picturebox.Image = bm
            picturebox.Refresh()
        End Sub

        ''' <summary>
        ''' Draws a small green mark at the point, and only when z is above zero.
        ''' </summary>
        Public Sub DrawPoint(ByVal x As Integer, ByVal y As Integer, ByVal z As Integer)
            ' set the pen color and size.
            Dim p As New Pen(Color.Green, 4)
            Dim tpoint = Transform(x, y, z)

            ' draw the point.
            If z > 0 Then
                Dim px As Integer = tpoint.x
                Dim py As Integer = tpoint.y
                g.DrawEllipse(p, px, py, 1, 0)

            End If
            p.Dispose()
        End Sub

        ''' <summary>
        ''' Draws a one-pixel black line between two world points; z plays no part in where it
        ''' lands.
        ''' </summary>
        Public Sub DrawLine(ByVal x As Integer, ByVal y As Integer, ByVal z As Integer, ByVal x2 As Integer, ByVal y2 As Integer, ByVal z2 As Integer, ByRef front As Integer)
            ' set the pen color and size.
            Dim p As New Pen(Color.Black, 1)
            Dim point1 = Transform(x, y, z)
            Dim point2 = Transform(x2, y2, z2)
            Dim px As Integer = point1.x
            Dim py As Integer = point1.y
            Dim px2 As Integer = point2.x
            Dim py2 As Integer = point2.y

            ' draw a line to those points.
            g.DrawLine(p, px, py, px2, py2)
            p.Dispose()
        End Sub

        ''' <summary>
        ''' Fills a triangle whose corners blend from their own colours toward a centre colour that
        ''' averages the three. Example: pure blue, green and red corners each sum to 255 per
        ''' channel, so the centre is (85, 85, 85).
        ''' </summary>
        Public Sub DrawGradientFillTriangle(ByVal pt1 As PointClass, ByVal pt2 As PointClass, ByVal pt3 As PointClass, ByVal color1 As Color, ByVal color2 As Color, ByVal color3 As Color)
            Try
                ' transform the points into the graphics viewport.
                pt1 = Transform(pt1.x, pt1.y, pt1.z)
                pt2 = Transform(pt2.x, pt2.y, pt2.z)
                pt3 = Transform(pt3.x, pt3.y, pt3.z)

                ' set up and draw the gradient triangle.
                points(0).X = pt1.x
                points(0).Y = pt1.y
                points(1).X = pt2.x
                points(1).Y = pt2.y
                points(2).X = pt3.x
                points(2).Y = pt3.y
                ' The shared path is reset so the previous triangle's lines are not kept.
                path.Reset()
                path.AddLines(points)
                pthGrBrush = New PathGradientBrush(path)
                Dim r As Integer = color1.R
                r += color2.R
                r += color3.R
                ' Assigning the Double quotient back to an Integer rounds it.
                r = r / 3
                Dim green As Integer = color1.G
                green += color2.G
                green += color3.G
                green = green / 3
                Dim b As Integer = color1.B
                b += color2.B
                b += color3.B
                b = b / 3
                pthGrBrush.CenterColor = Color.FromArgb(255, r, green, b)
                Dim colors() As Color = {color1, color2, color3}
                ' One surround colour per path point, in the same order as the corners.
                pthGrBrush.SurroundColors = colors
                g.FillPath(pthGrBrush, path)
                colors = Nothing
            Catch ex As Exception
            End Try
            ' Runs after the Try so the brush is released whether or not drawing failed; any
            ' exception inside the Try skips the triangle without a message.
            If Not pthGrBrush Is Nothing Then
                pthGrBrush.Dispose()
                pthGrBrush = Nothing
            End If
        End Sub

        ''' <summary>
        ''' Fills an ellipse of the given size centred on the point, then writes the point's map
        ''' height (originalZ, not the rotated z) beside it on a dark background, 20 units right and
        ''' 15 up.
        ''' </summary>
        Public Sub DrawCursor(ByRef brush As Brush, ByVal pt1 As PointClass, ByRef width As Double, ByRef height As Double)
            Dim z As Double = pt1.originalZ
            Dim tpoint = Transform(pt1.x, pt1.y, pt1.z)
            Dim px = tpoint.x
            Dim py = tpoint.y
            Dim rectangle As New Rectangle()
            rectangle.X = px - width / 2
            rectangle.Y = py - height / 2
            rectangle.Width = width
            rectangle.Height = height
            g.FillEllipse(brush, rectangle)
            Me.DrawString(z, pt1, 20, -15, 10, Color.FromArgb(255, 200, 0), Color.FromArgb(66, 75, 85))
        End Sub



        ''' <summary>
        ''' Centres the text horizontally on the point plus offsetX, with its top edge at the
        ''' point's y plus offsetY. GraphicsUnit.World makes size a height in drawing units rather
        ''' than points. The background box is drawn only when bkColor differs from the empty Color;
        ''' DrawAxis passes Nothing to skip it.
        ''' </summary>
        Public Sub DrawString(ByVal text As String, ByVal pt1 As PointClass, ByVal offsetX As Double, ByVal offsetY As Double, ByVal size As Integer, ByVal color As Color, ByVal bkColor As Color)
            pt1 = Transform(pt1.x, pt1.y, pt1.z)
            ' create a Font object.
            Dim font As New Font("Ariel", size, FontStyle.Regular, GraphicsUnit.World)
            ' measure the string to see how big the image is.
            Dim strSz As New System.Drawing.SizeF(1000, 1000)
            ' The measured size serves both for centring and for the background box.
            Dim sz As System.Drawing.SizeF = g.MeasureString(text, font, strSz, StringFormat.GenericDefault)
            ' draw the background rectangle, if requested.
            Dim rect As New RectangleF
            If bkColor <> Nothing Then
                rect.X = CSng(pt1.x - (sz.Width / 2) + offsetX)
                rect.Y = CSng(pt1.y + offsetY)
                rect.Width = sz.Width
                rect.Height = sz.Height
                g.FillRectangle(New SolidBrush(bkColor), rect)
            End If
            ' draw the string in the center of the specified point.
            g.DrawString(text, font, New SolidBrush(color), CSng(pt1.x - (sz.Width / 2) + offsetX), CSng(pt1.y + offsetY), StringFormat.GenericDefault)
            font = Nothing
        End Sub
    End Class

    ''' <summary>
    ''' Raises or lowers the point at grid column x, row y by inc map units. The screen position
    ''' moves along yVec, so the change follows the current rotation and scaling without rebuilding
    ''' the view. originalZ records the new map value for colouring, the cursor label and later
    ''' Set_viewport_angle calls. Axis ticks and labels keep the range from the last
    ''' Set_viewport_angle.
    ''' </summary>
    Public Sub IncZ(ByVal x As Double, ByVal y As Double, ByVal inc As Double)
        ' Rows hold X_Array.Length values, as Set_viewport_angle builds them. The Double index is
        ' rounded to an Integer before the array is read.
        Dim pt As PointClass = points(y * X_Array.Length + x)
        pt = pt.Translate(yVec.x * inc, yVec.y * inc, yVec.z * inc)
        pt.originalZ = (pt.originalZ + inc)
        points(y * X_Array.Length + x) = pt
        ' Ranges come from the original values so the colour scale follows the edited height;
        ' every point is then recoloured, since one new minimum or maximum shifts all the others.
        extentValues = GetOriginalExtents()
        Dim i As Integer
        '   color the points.
        For i = 0 To points.Length - 1
            If Not (points(i) Is Nothing) Then
                ' Maps a map value onto the colour table. With minZ 20, height 100 and colorCount
                ' 16, a value of 70 gives 8, which is pure green. The result is clamped to 15 and
                ' rounded to the nearest index.
                Dim index = (points(i).originalZ - extentValues.minZ) / extentValues.height * colorCount
                If index > colorCount - 1 Then
                    index = colorCount - 1
                End If
                points(i).SetColor(gradientColors(index))
            End If
        Next
    End Sub

    ''' <summary>
    ''' Raises the point at grid column x, row y by one map unit.
    ''' </summary>
    Public Sub Increase_MAP(ByVal x As Double, ByVal y As Double)
        IncZ(x, y, 1)
    End Sub

    ''' <summary>
    ''' Lowers the point at grid column x, row y by one map unit.
    ''' </summary>
    Public Sub Decrease_MAP(ByVal x As Double, ByVal y As Double)
        IncZ(x, y, -1)
    End Sub

    ''' <summary>
    ''' Looks up the point at grid column x, row y with the same row-major index as IncZ; an index
    ''' outside the array returns 0 instead of a point.
    ''' </summary>
    Private Function GetPoint(ByVal x As Double, ByVal y As Double)
        Try
            Return points(y * X_Array.Length + x)
        Catch ex As Exception
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Bounding ranges of the map values (originalX, originalY, originalZ) over all non-empty
    ''' slots, so edits by IncZ count and rotations do not.
    ''' </summary>
    Private Function GetOriginalExtents()
        Dim extentValues As New Extent
        Dim i As Integer

        For i = 0 To points.Length - 1
            ' get min and max X values.
            If Not (points(i) Is Nothing) Then
                If points(i).originalX < extentValues.minX Then
                    extentValues.minX = points(i).originalX
                End If
            End If
            If Not (points(i) Is Nothing) Then
                If (points(i).originalX > extentValues.maxX) Then
                    extentValues.maxX = points(i).originalX
                End If
            End If

            ' get min and max Y values.
            If Not (points(i) Is Nothing) Then
                If (points(i).originalY < extentValues.minY) Then
                    extentValues.minY = points(i).originalY
                End If
            End If
            If Not (points(i) Is Nothing) Then
                If (points(i).originalY > extentValues.maxY) Then
                    extentValues.maxY = points(i).originalY
                End If
            End If

            ' get min and max Z values.
            If Not (points(i) Is Nothing) Then
                If (points(i).originalZ < extentValues.minZ) Then
                    extentValues.minZ = points(i).originalZ
                End If
            End If
            If Not (points(i) Is Nothing) Then
                If (points(i).originalZ > extentValues.maxZ) Then
                    extentValues.maxZ = points(i).originalZ
                End If
            End If
        Next

        ' figure out the width, breadth, and height
        extentValues.width = extentValues.maxX - extentValues.minX
        extentValues.breadth = extentValues.maxY - extentValues.minY
        extentValues.height = extentValues.maxZ - extentValues.minZ
        ' A flat map has no height; one unit keeps its scale and colours finite.
        If extentValues.height = 0 Then extentValues.height = 1

        Return extentValues
    End Function

    ''' <summary>
    ''' Same as GetOriginalExtents but over the current coordinates, which reflect whatever
    ''' translate, scale and rotate steps have already been applied.
    ''' </summary>
    Private Function GetExtents()
        Dim extentValues As New Extent
        Dim i As Integer

        For i = 0 To points.Length - 1
            ' get min and max X values.
            If Not (points(i) Is Nothing) Then
                If points(i).x < extentValues.minX Then
                    extentValues.minX = points(i).x
                End If
            End If
            If Not (points(i) Is Nothing) Then
                If (points(i).x > extentValues.maxX) Then
                    extentValues.maxX = points(i).x
                End If
            End If

            ' get min and max Y values.
            If Not (points(i) Is Nothing) Then
                If (points(i).y < extentValues.minY) Then
                    extentValues.minY = points(i).y
                End If
            End If
            If Not (points(i) Is Nothing) Then
                If (points(i).y > extentValues.maxY) Then
                    extentValues.maxY = points(i).y
                End If
            End If

            ' get min and max Z values.
            If Not (points(i) Is Nothing) Then
                If (points(i).z < extentValues.minZ) Then
                    extentValues.minZ = points(i).z
                End If
            End If
            If Not (points(i) Is Nothing) Then
                If (points(i).z > extentValues.maxZ) Then
                    extentValues.maxZ = points(i).z
                End If
            End If
        Next

        ' figure out the width, breadth, and height
        extentValues.width = extentValues.maxX - extentValues.minX
        extentValues.breadth = extentValues.maxY - extentValues.minY
        extentValues.height = extentValues.maxZ - extentValues.minZ
        ' A flat map has no height; one unit keeps its scale and colours finite.
        If extentValues.height = 0 Then extentValues.height = 1

        Return extentValues
    End Function

    ''' <summary>
    ''' Builds the box and ticks in the centred, scaled space of extents, while the label numbers
    ''' come from the map values: y labels from the first point of each row, x labels from the first
    ''' row, z labels stepping through extentValues. All positions are set unrotated, so RotateAxis
    ''' must follow.
    ''' </summary>
    Private Sub CreateAxis(ByRef extents As Extent, ByVal extentValues As Extent, ByVal XLabel As String, ByVal YLabel As String, ByVal ZLabel As String)

        axisPoints(0) = New PointClass(extents.minX, extents.minY, (extents.minZ))
        axisPoints(1) = New PointClass(extents.minX, extents.maxY, extents.minZ)
        axisPoints(2) = New PointClass(extents.maxX, extents.maxY, extents.minZ)
        axisPoints(3) = New PointClass(extents.maxX, extents.minY, extents.minZ)
        axisPoints(4) = New PointClass(extents.minX, extents.minY, extents.maxZ)
        axisPoints(5) = New PointClass(extents.minX, extents.maxY, (extents.maxZ))
        axisPoints(6) = New PointClass(extents.maxX, extents.maxY, extents.maxZ)
        axisPoints(7) = New PointClass(extents.maxX, extents.minY, extents.maxZ)
        Dim i As Integer
        Dim axisIndex = 8
        Dim labelIndex = 0
        ' create the 2 smaller axis points and 1 label point for the y-axis.
        Dim interval As Double = 0.1 * extents.breadth
        Dim x_interval As Double = 0.1 * extentValues.width
        Dim y_interval As Double = 0.1 * extentValues.breadth
        Dim z_interval As Double = 0.1 * extentValues.height
        Dim yLabelValue As Double = extentValues.minY
        Dim xLabelValue As Double = extentValues.minX
        Dim zLabelValue As Double = extentValues.minZ

        Dim y As Double = extents.minY
        ' Each row gets a tick running outward from the box's left edge by one thirtieth of the
        ' width, and a label anchor twice as far out.
        For i = 0 To Y_Array.Length - 1
            ' small axis for the y
            y = points(i * X_Array.Length).y
            axisPoints(axisIndex) = New PointClass(extents.minX, y, extents.minZ)
            axisIndex += 1
            axisPoints(axisIndex) = New PointClass(extents.minX - extents.width / 30, y, (extents.minZ))
            axisIndex += 1

            axisLabelPoints(labelIndex) = New PointClass(extents.minX - extents.width / 15, y, extents.minZ)

            ' create the label for the y-axis.
            yLabelValue = points(i * X_Array.Length).originalY
            axisLabels(labelIndex) = yLabelValue.ToString
            labelIndex += 1
        Next

        ' create the smaller axis points and label points for the x-axis.
        interval = 0.1 * extents.width
        Dim x As Double = extents.minX
        ' Each column gets a tick below the front edge plus a label; the first row's points carry
        ' every x value, so they are used here.
        For i = 0 To X_Array.Length - 1
            ' small axis for the x
            x = points(i).x
            axisPoints(axisIndex) = New PointClass(x, extents.minY, extents.minZ)
            axisIndex += 1
            axisPoints(axisIndex) = New PointClass(x, extents.minY - (extents.width / 30), extents.minZ)
            axisIndex += 1

            ' create the label for the x-axis.
            xLabelValue = points(i).originalX
            axisLabelPoints(labelIndex) = New PointClass(x, extents.minY - extents.width / 15, extents.minZ)
            axisLabels(labelIndex) = xLabelValue.ToString
            labelIndex += 1
        Next

        ' create the smaller axis points and label points for the z-axis.
        interval = 0.1 * extents.height
        Dim z As Double = extents.minZ
        ' Eleven z ticks sit at 0%, 10% and so on up to 100% of the unraised height. Labels
        ' start at the smallest map value; for values from 20 to 120 they read 20, 30 … 120.
        For i = 0 To 10

            ' add the small axis lines to the axisPoints array.
            ' add the label points to the labelPoints array.
            ' create the label for the z-axis.

            axisPoints(axisIndex) = New PointClass(extents.maxX, extents.minY, z)
            axisIndex += 1
            axisPoints(axisIndex) = New PointClass(extents.maxX + extents.width / 30, extents.minY, z)
            axisIndex += 1
            axisLabelPoints(labelIndex) = New PointClass(extents.maxX + extents.width / 15, extents.minY, z)
            axisLabels(labelIndex) = zLabelValue.ToString
            labelIndex += 1

            ' Labels step in map units and ticks in scaled units, so the two advance by different
            ' amounts.
            zLabelValue += z_interval
            z += interval
        Next

        ' add the labels for x,y and z axis.
        axisLabelPoints(labelIndex) = New PointClass(extents.minX - extents.width / 7, extents.minY + extents.breadth / 2, extents.minZ)
        axisLabels(labelIndex) = YLabel
        labelIndex += 1
        axisLabelPoints(labelIndex) = New PointClass(extents.minX + extents.width / 2, extents.minY - extents.width / 3, extents.minZ)
        axisLabels(labelIndex) = XLabel
        labelIndex += 1
        axisLabelPoints(labelIndex) = New PointClass(extents.maxX + extents.width / 7, extents.minY, extents.minZ + extents.height / 2)
        axisLabels(labelIndex) = ZLabel
        labelIndex += 1
    End Sub
    ''' <summary>
    ''' Stores the labels and arrays, fills the colour table, builds and orients the points at a 70°
    ''' tilt and 25° spin, then sizes the viewport. The viewport reaches half the scaled width
    ''' beyond each side in x and half the scaled height above and below in y, with minY and maxY
    ''' passed swapped so higher values appear higher on screen.
    ''' </summary>
    Public Sub New(ByRef picturebox As PictureBox, ByRef X_Array() As Integer, ByRef Y_Array() As Integer, ByRef Z_Array() As Integer, ByVal XLabel As String, ByVal YLabel As String, ByVal ZLabel As String)
        xLabelText = XLabel
        yLabelText = YLabel
        zLabelText = ZLabel
        Me.X_Array = X_Array
        Me.Y_Array = Y_Array
        Me.Z_Array = Z_Array
        Dim i As Integer = 0
        ' Seventeen steps from blue through cyan, green and yellow to red; colorCount ends at 16
        ' because i is incremented sixteen times.
        gradientColors(i) = Color.FromArgb(0, 0, 255)
        i += 1
        gradientColors(i) = Color.FromArgb(0, 64, 255)
        i += 1
        gradientColors(i) = Color.FromArgb(0, 128, 255)
        i += 1
        gradientColors(i) = Color.FromArgb(0, 192, 255)
        i += 1
        gradientColors(i) = Color.FromArgb(0, 255, 255)
        i += 1
        gradientColors(i) = Color.FromArgb(0, 255, 192)
        i += 1
        gradientColors(i) = Color.FromArgb(0, 255, 128)
        i += 1
        gradientColors(i) = Color.FromArgb(0, 255, 64)
        i += 1
        gradientColors(i) = Color.FromArgb(0, 255, 0)
        i += 1
        gradientColors(i) = Color.FromArgb(64, 255, 0)
        i += 1
        gradientColors(i) = Color.FromArgb(128, 255, 0)
        i += 1
        gradientColors(i) = Color.FromArgb(192, 255, 0)
        i += 1
        gradientColors(i) = Color.FromArgb(255, 255, 0)
        i += 1
        gradientColors(i) = Color.FromArgb(255, 192, 0)
        i += 1
        gradientColors(i) = Color.FromArgb(255, 128, 0)
        i += 1
        gradientColors(i) = Color.FromArgb(255, 64, 0)
        i += 1
        gradientColors(i) = Color.FromArgb(255, 0, 0)
        colorCount = i

        cursorX2 = 0
        cursorY2 = 0

        ' Must run before the viewport is created, because the viewport's ranges come from the
        ' extents it computes; initialized is still False here, so the points are built from the
        ' arrays.
        Me.Set_viewport_angle(70, 0, 25)
        viewport = New GraphicsViewPort(extents.minX - extents.width / 2, extents.maxY + extents.height / 2, extents.maxX + extents.width / 2, extents.minY - extents.height / 2, picturebox.Width, picturebox.Height, picturebox)
        initialized = True
    End Sub

    ''' <summary>
    ''' Rebuilds the view from the map values at the given angles in degrees, discarding any earlier
    ''' Rotate calls. Points are built from the arrays on the first call and reset to their map
    ''' values on later calls, then coloured, centred on the origin, scaled, given axes and rotated.
    ''' </summary>
    Public Sub Set_viewport_angle(ByVal angleX As Double, ByVal angleY As Double, ByVal angleZ As Double)
        pointCount = 0
        Dim i, id_y, id_x, xValue, yValue As Integer
        If Not initialized Then
            ' Row id_y holds X_Array.Length points, and each height comes from the same position
            ' in Z_Array.
            For id_y = 0 To Y_Array.Length - 1
                yValue = Y_Array(id_y)
                For id_x = 0 To X_Array.Length - 1
                    xValue = X_Array(id_x)
                    points(pointCount) = New PointClass(xValue, yValue, Z_Array(id_y * X_Array.Length + id_x))
                    pointCount += 1
                Next
            Next
        Else
            For i = 0 To points.Length - 1
                If Not (points(i) Is Nothing) Then
                    points(i).Reset()
                End If
            Next
        End If


        ' create yVec
        yVec = New PointClass(0, 0, 1)
        ' translate the points around the origin (0, 0, 0)
        ' first, get the extents for the original point set.
        extentValues = GetExtents()

        ' color the points.
        For i = 0 To points.Length - 1
            If Not (points(i) Is Nothing) Then
                ' Same mapping as IncZ; here extentValues equals the original ranges because every
                ' point has just been built or reset.
                Dim index = (points(i).originalZ - extentValues.minZ) / extentValues.height * colorCount
                If index > colorCount - 1 Then
                    index = colorCount - 1
                End If
                points(i).SetColor(gradientColors(index))
            End If
        Next

        ' Centring uses the midpoint of each range, which Translate rounds to whole units.
        Dim xMiddle = (extentValues.minX + extentValues.maxX) / 2
        Dim yMiddle = (extentValues.minY + extentValues.maxY) / 2
        Dim zMiddle = (extentValues.minZ + extentValues.maxZ) / 2
        ' translate the points.
        For i = 0 To points.Length - 1
            If Not (points(i) Is Nothing) Then
                points(i) = points(i).Translate(-xMiddle, -yMiddle, -zMiddle)
                ' Scaling y by width/breadth and z by width/height makes all three ranges the same
                ' size. Example: x from 0 to 300, y from 0 to 150 and z from 20 to 120 give a y
                ' factor of 2 and a z factor of 3, so each range becomes 300.
                points(i) = points(i).Scale(1, extentValues.width / extentValues.breadth, extentValues.width / extentValues.height)
            End If
        Next

        ' scale yVec as well.
        yVec = yVec.Scale(1, extentValues.width / extentValues.breadth, extentValues.width / extentValues.height)
        ' get the extents for the x, y and z axis.
        extents = GetExtents()

        ' create the axis points and label positions.
        Dim maxZ = extents.maxZ
        ' The box top is raised to 1.2 times the surface height so it clears the highest point,
        ' then restored so extents keeps the surface's real top.
        extents.maxZ = extents.minZ + extents.height * 1.2
        CreateAxis(extents, extentValues, xLabelText, yLabelText, zLabelText)
        extents.maxZ = maxZ

        ' rotate the axis and points on the x and y axis.
        RotateAxis(0, 0, angleZ)
        ' Tilt about x follows the spin about z, in the same order for the axes and the points so
        ' they stay aligned.
        RotateAxis(angleX, 0, 0)
        RotatePoints(0, 0, angleZ)
        RotatePoints(angleX, 0, 0)
    End Sub

    ''' <summary>
    ''' Converts degrees to radians and turns the box corners, tick points and label anchors the
    ''' same way as the points.
    ''' </summary>
    Private Sub RotateAxis(ByVal xRot As Double, ByVal yRot As Double, ByVal zRot As Double)
        xRot = xRot * Math.PI / 180
        yRot = yRot * Math.PI / 180
        zRot = zRot * Math.PI / 180
        Dim i As Integer
        ' rotate the axis.
        For i = 0 To axisPoints.Length - 1
            If Not (axisPoints(i) Is Nothing) Then
                axisPoints(i) = axisPoints(i).Rotate(xRot, yRot, zRot)
            End If
        Next

        ' rotate the axis label points.
        For i = 0 To axisLabelPoints.Length - 1
            If Not (axisLabelPoints(i) Is Nothing) Then
                axisLabelPoints(i) = axisLabelPoints(i).Rotate(xRot, yRot, zRot)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Turns every grid point and yVec, so later IncZ steps follow the new orientation.
    ''' </summary>
    Private Sub RotatePoints(ByVal xRot As Double, ByVal yRot As Double, ByVal zRot As Double)
        xRot = xRot * Math.PI / 180
        yRot = yRot * Math.PI / 180
        zRot = zRot * Math.PI / 180
        Dim i As Integer

        ' rotate the points.
        For i = 0 To points.Length - 1
            If Not (points(i) Is Nothing) Then
                points(i) = points(i).Rotate(xRot, yRot, zRot)
            End If
        Next

        ' rotate yVec as well
        yVec = yVec.Rotate(xRot, yRot, zRot)
    End Sub

    ' rotate the axis and points on the x, y and z axis.
    Public Sub Rotate(ByVal xRot As Double, ByVal yRot As Double, ByVal zRot As Double)
        ' Angles in degrees, added on top of the current orientation; the next Set_viewport_angle
        ' discards them, and nothing is redrawn until Draw is called.
        RotateAxis(xRot, yRot, zRot)
        RotatePoints(xRot, yRot, zRot)
    End Sub

    ' translate the points on the x, y and z axis.
    Private Sub TranslatePoints(ByVal xRot As Double, ByVal yRot As Double, ByVal zRot As Double)
        ' The arguments pass through the degree-to-radian factor before being used as offsets, and
        ' Translate then rounds them: 180 becomes π and then 3.
        xRot = xRot * Math.PI / 180
        yRot = yRot * Math.PI / 180
        zRot = zRot * Math.PI / 180
        Dim i As Integer

        ' translate the points.
        For i = 0 To points.Length - 1
            If Not (points(i) Is Nothing) Then
                points(i) = points(i).Translate(xRot, yRot, zRot)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Called with -1 before the surface for the edges behind it, the ticks and the labels, and
    ''' with any other value after the surface for the three edges that should cover it: the near
    ''' vertical and two top edges.
    ''' </summary>
    Private Sub DrawAxis(ByVal front As Integer)
        'First draw back axis
        If front = -1 Then
            Dim i As Integer
            For i = 0 To 2
                viewport.DrawLine(axisPoints(i).x, axisPoints(i).y, axisPoints(i).z, axisPoints(i + 1).x, axisPoints(i + 1).y, axisPoints(i + 1).z, front)
            Next
            ' connect the large rectangles.
            viewport.DrawLine(axisPoints(3).x, axisPoints(3).y, axisPoints(3).z, axisPoints(0).x, axisPoints(0).y, axisPoints(0).z, front)

            viewport.DrawLine(axisPoints(2).x, axisPoints(2).y, axisPoints(2).z, axisPoints(6).x, axisPoints(6).y, axisPoints(6).z, front)
            viewport.DrawLine(axisPoints(3).x, axisPoints(3).y, axisPoints(3).z, axisPoints(7).x, axisPoints(7).y, axisPoints(7).z, front)

            ' draw the small axis lines.
            For i = 8 To axisPoints.Length - 1 Step 2
                If Not (axisPoints(i) Is Nothing) Then viewport.DrawLine(axisPoints(i).x, axisPoints(i).y, axisPoints(i).z, axisPoints(i + 1).x, axisPoints(i + 1).y, axisPoints(i + 1).z, front)
            Next

            ' draw the axis labels.
            ' first, get the closest Y and X.
            Dim p As PointClass = GetPoint(cursorX, cursorY)
            Dim fc As Color
            For i = 0 To axisLabelPoints.Length - 1
                If Not (axisLabelPoints(i) Is Nothing) Then
                    fc = Color.Black
                    If (i < Y_Array.Length) Then
                        If (CDbl(axisLabels(i)) = p.originalY) Then
                            fc = Color.Red
                        End If
                    End If
                    If ((i >= Y_Array.Length) And (i < Y_Array.Length + X_Array.Length)) Then
                        If (CDbl(axisLabels(i)) = p.originalX) Then
                            fc = Color.Red
                        End If
                    End If
                    viewport.DrawString(axisLabels(i), axisLabelPoints(i), 0, 0, 9, fc, Nothing)
                End If
            Next
        Else
            'Draw front axis
            viewport.DrawLine(axisPoints(1).x, axisPoints(1).y, axisPoints(1).z, axisPoints(5).x, axisPoints(5).y, axisPoints(5).z, front)

            viewport.DrawLine(axisPoints(5).x, axisPoints(5).y, axisPoints(5).z, axisPoints(6).x, axisPoints(6).y, axisPoints(6).z, front)
            viewport.DrawLine(axisPoints(6).x, axisPoints(6).y, axisPoints(6).z, axisPoints(7).x, axisPoints(7).y, axisPoints(7).z, front)

        End If
    End Sub

    ''' <summary>
    ''' Paints the surface as two gradient triangles per cell in row order with no depth sorting, so
    ''' later rows cover earlier ones where they overlap, then draws grid lines over it. Wireframe
    ''' mode skips only the fill.
    ''' </summary>
    Private Sub DrawGraph(ByVal wireFrame As Boolean)
        Dim x, y As Integer
        ' draw the triangles.
        If Not wireFrame Then
            ' draw all triangles, but the ones in the back.
            For y = 0 To Y_Array.Length - 2
                For x = 0 To X_Array.Length - 2
                    If Not (points(x) Is Nothing) Then
                        ' Each grid cell is split into two triangles: (x, y), (x, y+1), (x+1, y+1)
                        ' and (x+1, y+1), (x+1, y), (x, y). Rows hold X_Array.Length values, as
                        ' Set_viewport_angle stores them.
                        viewport.DrawGradientFillTriangle(points(y * X_Array.Length + x), points((y + 1) * X_Array.Length + x), points((y + 1) * X_Array.Length + x + 1), points(y * X_Array.Length + x).pointColor, points((y + 1) * X_Array.Length + x).pointColor, points((y + 1) * X_Array.Length + x + 1).pointColor)
                        ' Example: with 4 points per row, the cell at x = 1, y = 2 uses points 9,
                        ' 13, 14 and then 14, 10, 9.
                        viewport.DrawGradientFillTriangle(points((y + 1) * X_Array.Length + x + 1), points(y * X_Array.Length + x + 1), points(y * X_Array.Length + x), points((y + 1) * X_Array.Length + x + 1).pointColor, points(y * X_Array.Length + x + 1).pointColor, points(y * X_Array.Length + x).pointColor)
                    End If
                Next
            Next

        End If

        ' draw lines around all sides of the triangles.
        ' draw lines in the front of the triangles.
        For y = 0 To Y_Array.Length - 2
            For x = 0 To X_Array.Length - 2
                If (points(x) Is Nothing) Then
                Else
                    ' Each cell draws the line to the next column and the line to the next row;
                    ' the last row and last column have no cells of their own, so the two loops
                    ' below add their lines.
                    viewport.DrawLine(points(y * X_Array.Length + x).x, points(y * X_Array.Length + x).y, points(y * X_Array.Length + x).z, points(y * X_Array.Length + x + 1).x, points(y * X_Array.Length + x + 1).y, points(y * X_Array.Length + x + 1).z, 0)
                    viewport.DrawLine(points(y * X_Array.Length + x).x, points(y * X_Array.Length + x).y, points(y * X_Array.Length + x).z, points((y + 1) * X_Array.Length + x).x, points((y + 1) * X_Array.Length + x).y, points((y + 1) * X_Array.Length + x).z, 0)
                End If
            Next
        Next

        For x = 0 To X_Array.Length - 2
            If Not (points(x) Is Nothing) Then
                viewport.DrawLine(points((Y_Array.Length - 1) * X_Array.Length + x).x, points((Y_Array.Length - 1) * X_Array.Length + x).y, points((Y_Array.Length - 1) * X_Array.Length + x).z, points((Y_Array.Length - 1) * X_Array.Length + x + 1).x, points((Y_Array.Length - 1) * X_Array.Length + x + 1).y, points((Y_Array.Length - 1) * X_Array.Length + x + 1).z, 0)
            End If
        Next

        For y = 0 To Y_Array.Length - 2
            If Not (points(X_Array.Length - 1) Is Nothing) Then
                viewport.DrawLine(points(y * X_Array.Length + X_Array.Length - 1).x, points(y * X_Array.Length + X_Array.Length - 1).y, points(y * X_Array.Length + X_Array.Length - 1).z, points((y + 1) * X_Array.Length + X_Array.Length - 1).x, points((y + 1) * X_Array.Length + X_Array.Length - 1).y, points((y + 1) * X_Array.Length + X_Array.Length - 1).z, 0)
            End If
        Next

    End Sub

    ''' <summary>
    ''' Draws a 10 by 10 disc at grid column x, row y, together with that point's height label.
    ''' </summary>
    Private Sub DrawCursor(ByVal brush As Brush, ByVal x As Double, ByVal y As Double)
        Dim p As PointClass
        p = GetPoint(x, y)
        viewport.DrawCursor(brush, p, 10, 10)
    End Sub

    ''' <summary>
    ''' The back axis goes under the surface, the cursors over it and the front edges last over
    ''' everything; the bitmap is shown only once all of them are drawn.
    ''' </summary>
    Public Sub Draw(ByVal wireFrame As Boolean)
        ' draw the graph.
        ' clear the view port.
        If Not initialized Then Return

        viewport.Clear()

        ' draw the axis.
        DrawAxis(-1)

        ' draw the triangles.
        DrawGraph(wireFrame)

        ' draw the cursors.
        DrawCursor(Brushes.Red, cursorX, cursorY)
        DrawCursor(Brushes.Blue, cursorX2, cursorY2)

        ' draw the axis.
        DrawAxis(1)

        ' swap the buffers so the new image is displayed.
        viewport.SwapBuffers()
    End Sub

    ' set the cursor point.
    Public Sub Set_Cursor(ByVal x As Integer, ByVal y As Integer)
        ' Grid column and row of the red cursor; the change shows at the next Draw.
        cursorX = x
        cursorY = y
    End Sub

    Public Sub Set_Current_Cursor(ByVal x As Integer, ByVal y As Integer)
        ' Grid column and row of the blue cursor; the change shows at the next Draw.
        cursorX2 = x
        cursorY2 = y
    End Sub

End Class
