Imports System.Drawing
Imports System.Drawing.Color
Imports System.Drawing.Drawing2D

Public Class Gauge
    Dim g As Graphics
    Dim startRange As Integer
    Dim endRange As Integer
    Dim numberCount As Integer
    Dim startRedLineRange As Integer
    Dim endRedLineRange As Integer
    Dim backgroundColor As color
    Dim line1 As String
    Dim line2 As String
    Dim line3 As String
    Dim valueScale As Double = 1
    Dim value As Double


    Public Sub New(ByVal value As Double, ByVal startRange As Integer, ByVal endRange As Integer, ByVal labelIncrement As Integer, ByVal startRedLineRange As Integer, ByVal endRedLineRange As Integer, ByVal backgroundColor As color, ByVal line1 As String, ByVal line2 As String, ByVal line3 As String, ByVal g As Graphics)
        ' This Graphics is kept and used by every later Draw call.
        Me.g = g
        Me.startRange = startRange
        Me.endRange = endRange
        Me.startRedLineRange = startRedLineRange
        Me.endRedLineRange = endRedLineRange
        Me.backgroundColor = backgroundColor
        ' Example: 0 to 8000 with labelIncrement 1000 gives 9 labels. The quotient is rounded to
        ' an Integer, and a labelIncrement of zero makes that conversion throw an
        ' OverflowException.
        Me.numberCount = (endRange - startRange) / labelIncrement + 1
        Me.line1 = line1
        Me.line2 = line2
        Me.line3 = line3
    End Sub

    'This point rotated around point (0,0)
    Private Function RotatePoint(ByVal point As Point, ByVal angle As Double)
        Dim newPoint As Point = New Point(0, 0)
        Dim angleInRadians As Double = angle * Math.PI / 180

        ' The results are rounded to whole pixels when stored in the Point.
        newPoint.X = point.X * Math.Cos(angleInRadians) - point.Y * Math.Sin(angleInRadians)
        newPoint.Y = point.X * Math.Sin(angleInRadians) + point.Y * Math.Cos(angleInRadians)
        Return newPoint
    End Function

    'This point translated ot and x and y offset.
    Private Function TranslatePoint(ByVal point As Point, ByVal x As Double, ByVal y As Double)
        ' Point is a structure passed ByVal, so the caller's point is unchanged and only the
        ' returned copy is moved.
        point.X = point.X + x
        point.Y = point.Y + y
        Return point
    End Function

    Public Sub SetBackgroundColor(ByVal color As Color)
        backgroundColor = color
    End Sub

    Public Sub SetValue(ByVal value As Double)
        Me.value = value
    End Sub

    Public Sub SetValueScale(ByVal valueScale As Double)
        Me.valueScale = valueScale
    End Sub

    Public Sub SetLine2(ByVal line As String)
        line2 = line
    End Sub

    Public Sub SetLine3(ByVal line As String)
        line3 = line
    End Sub

    Public Sub DrawRedLineSection(ByVal x As Integer, ByVal y As Integer, ByVal startRedLineRange As Integer, ByVal endRedLineRange As Integer, ByVal startRange As Integer, ByVal endRange As Integer, ByVal radius As Integer)

        Dim redLineSpan As Integer = endRedLineRange - startRedLineRange
        ' A span of zero or less draws no red band.
        If redLineSpan > 0 Then
            'Varibles for drawing arc
            Dim startAngle As Double = (startRedLineRange - startRange) / (endRange - startRange) * 320 + 20
            Dim endAngle As Double = (endRedLineRange - startRange) / (endRange - startRange) * 320 + 20
            'Offset end point due to round off error on lines drawn to create arc.
            endAngle = endAngle + 0.4
            Dim range As Integer = endRange - startRange
            ' Example: a red line from 6000 to 8000 on a 0 to 8000 scale gives 36 * 2000 / 8000 =
            ' 9 segments, so 10 outer and 10 inner points. A narrower band still takes one.
            Dim segmentCount As Integer = Math.Max(1, 36 * redLineSpan / range)
            Dim segmentAngle As Double = (endAngle - startAngle) / segmentCount

            'Array to hold points for drawing arc of red line section.
            Dim startPointArray(segmentCount * 2 + 1) As Point

            'Create points for red line section
            Dim outerPoint As Point = New Point(0, 1.01 * radius)
            Dim innerPoint As Point = New Point(0, 0.9 * radius)

            Dim angle As Double = startAngle
            Dim i As Integer = 0
            startPointArray(i) = RotatePoint(outerPoint, angle)
            ' Outer points fill the array forward from index 0 and inner points fill it backward
            ' from the end, so the path runs out along the outer arc and back along the inner one,
            ' enclosing a band.
            startPointArray(segmentCount * 2 - i + 1) = RotatePoint(innerPoint, angle)

            ' After segmentCount steps angle equals endAngle, so i stops at segmentCount and the
            ' two halves of the array meet.
            Do While (Math.Abs(endAngle - angle) > 0.01)
                i = i + 1
                angle = angle + segmentAngle
                startPointArray(i) = RotatePoint(outerPoint, angle)
                startPointArray(segmentCount * 2 - i + 1) = RotatePoint(innerPoint, angle)
            Loop

            'Translate all points by the origin 
            For i = 0 To segmentCount * 2 + 1
                startPointArray(i) = TranslatePoint(startPointArray(i), x, y)
            Next

            'Draw points as single path. Not connect pionts using LineTo seams to have round off proplems.
            Dim path As System.Drawing.Drawing2D.GraphicsPath = New Drawing2D.GraphicsPath()

            'Add all lines in to a path
            path.AddLines(startPointArray)
            g.FillPath(Brushes.Red, path)
        End If
    End Sub

    Public Sub DrawNumbers(ByVal x As Integer, ByVal y As Integer, ByVal radius As Integer, ByVal startRange As Integer, ByVal endRange As Integer, ByVal numberCount As Integer, ByVal scale As Double)
       
        Dim numbers(numberCount) As Integer
        Dim numberSet1(numberCount) As Point
        Dim numberSet2(numberCount) As Point
        Dim numberSet3(numberCount) As Point


        'Create points for numbers, number spaced evenly
        Dim point1X = 0.0
        ' Ticks run from 0.97 to 0.9 of the radius, and labels are centred at 0.75.
        Dim point1Y = 0.97 * radius
        Dim point2X = 0
        Dim point2Y = 0.9 * radius
        Dim point3X = 0
        Dim point3Y = 0.75 * radius

        ' With 9 labels from 0 to 8000, labels step by 1000 and ticks by 320 / 8 = 40 degrees.
        Dim numberIncrement As Integer = (endRange - startRange) / (numberCount - 1)
        Dim angleIncrement As Double = 320 / (numberCount - 1)
        Dim i As Integer
        Dim number As Integer = startRange
        Dim point1 As New Point(point1X, point1Y)
        point1 = RotatePoint(point1, 20)
        Dim point2 As New Point(point2X, point2Y)
        point2 = RotatePoint(point2, 20)
        Dim point3 As New Point(point3X, point3Y)
        point3 = RotatePoint(point3, 20)

        ' The arrays have numberCount + 1 slots, so this also fills one position past the last
        ' label, but only the first numberCount are drawn.
        For i = 0 To numberCount
            numbers(i) = number
            numberSet1(i) = point1
            numberSet2(i) = point2
            numberSet3(i) = point3
            number = number + numberIncrement
            point1 = RotatePoint(point1, angleIncrement)
            point2 = RotatePoint(point2, angleIncrement)
            point3 = RotatePoint(point3, angleIncrement)
        Next

        'Move Points to draw location.
        For i = 0 To numberCount
            numberSet1(i) = TranslatePoint(numberSet1(i), x, y)
            numberSet2(i) = TranslatePoint(numberSet2(i), x, y)
            numberSet3(i) = TranslatePoint(numberSet3(i), x, y)
        Next

        'Draw all the numbers
        Dim numberfont As System.Drawing.Font

        ' With GraphicsUnit.World the size is in drawing units, so it grows with scale like the
        ' rest of the dial.
        numberfont = New Font("Ariel", 10 * scale, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.World)
        For i = 0 To (numberCount - 1)
            g.DrawLine(Pens.Black, numberSet1(i).X, numberSet1(i).Y, numberSet2(i).X, numberSet2(i).Y)
            Dim numberStr As String = numbers(i)
            Dim sizeFnumberStr As SizeF
            Dim layoutRect As New SizeF(1000, 1000)
            sizeFnumberStr = g.MeasureString(numberStr, numberfont, layoutRect, StringFormat.GenericDefault)
            ' Subtracting half the measured size centres each label on its point.
            g.DrawString(numberStr, numberfont, (Brushes.Black), numberSet3(i).X - sizeFnumberStr.Width / 2, numberSet3(i).Y - sizeFnumberStr.Height / 2)
        Next

    End Sub

    'Draws Needle
    Public Sub DrawNeedle(ByVal x As Integer, ByVal y As Integer, ByVal angle As Double, ByVal radius As Double)

        Dim needle(3) As Point
        Dim offset As Double = radius * 0.05
        ' The four points form a diamond: a short tail behind the centre, two side points at 5% of
        ' the radius, and the tip at the full radius.
        needle(0) = New Point(0, -offset)
        needle(1) = New Point(offset, 0)
        needle(2) = New Point(0, radius)
        needle(3) = New Point(-offset, 0)

        Dim i As Integer
        For i = 0 To 3
            needle(i) = RotatePoint(needle(i), angle)
        Next

        For i = 0 To 3
            needle(i) = TranslatePoint(needle(i), x, y)
        Next

        Dim needlePath As System.Drawing.Drawing2D.GraphicsPath = New Drawing2D.GraphicsPath()

        'Add all lines in to a path
        needlePath.AddLines(needle)
        g.FillPath(New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(10, 1, 192)), needlePath)
    End Sub

    Public Sub DrawText(ByVal x As Integer, ByVal y As Integer, ByVal line1 As String, ByVal line2 As String, ByVal line3 As String, ByVal scale As Double)

        'set up font faces used in this drawing block
        Dim font1 As New System.Drawing.Font(
              "Ariel",                             'font face
              15 * scale,                                  'size in PixelTypes
              System.Drawing.FontStyle.Bold,      'font style, from enumeration
              System.Drawing.GraphicsUnit.World)  'what are X,Y coordinates based on?

        Dim font2 As New System.Drawing.Font(
              "Ariel",                             'font face
              14 * scale,                               'size in PixelTypes
              System.Drawing.FontStyle.Regular,   'font style, from enumeration
              System.Drawing.GraphicsUnit.World)  'what are X,Y coordinates based on?

        Dim font3 As New System.Drawing.Font(
              "Ariel",                          'font face
              8 * scale,                               'size in PixelTypes
              System.Drawing.FontStyle.Regular,   'font style, from enumeration
              System.Drawing.GraphicsUnit.World)  'what are X,Y coordinates based on?

        ' Line1 is drawn starting half its height below the centre, line2 ends half a line1 height
        ' above the centre, and line3 sits above line2. Line1 and line2 must therefore be measured
        ' before the lines above them are placed.
        Dim sizeFLine1 As SizeF
        Dim sizeFLine2 As SizeF
        Dim sizeFLine3 As SizeF
        Dim layoutRect As New SizeF(1000, 1000) 'create a SizeF struct/object that is larger than we'll ever need


        'text is drawn with respect to the upper left corner by default. To
        '  center text, measure how long it is in pixels before actually drawing it.
        sizeFLine1 = g.MeasureString(line1, font1, layoutRect, StringFormat.GenericDefault)

        'print text centered on screen
        g.DrawString(
               line1,                              'the string we are printing
               font1,                              'use this font face
               Brushes.Black,                     'paint the text with this brush
               x - (sizeFLine1.Width / 2),           'x,y location in window
               y + (sizeFLine1.Height / 2)
           )

        'text is drawn with respect to the upper left corner by default. To
        '  center text, measure how long it is in pixels before actually drawing it.
        sizeFLine2 = g.MeasureString(line2, font2, layoutRect, StringFormat.GenericDefault)

        'print text centered on screen
        g.DrawString(
               line2,                              'the string we are printing
               font2,                              'use this font face
               Brushes.Black,                     'paint the text with this brush
               x - (sizeFLine2.Width / 2),           'x,y location in window
               y - (sizeFLine2.Height) - sizeFLine1.Height / 2
           )

        'print text centered on screen
        sizeFLine3 = g.MeasureString(line3, font3, layoutRect, StringFormat.GenericDefault)
        g.DrawString(
               line3,                              'the string we are printing
               font3,                              'use this font face
               Brushes.Black,                     'paint the text with this brush
               x - (sizeFLine3.Width / 2),           'x,y location in window
               y - (sizeFLine3.Height) - sizeFLine1.Height / 2 - sizeFLine2.Height
           )
    End Sub

    ''' <summary>
    ''' Later fills paint over earlier ones. The face covers all but the outer 7% of the bezel, and
    ''' the needle and text go over the hub. Example at scale 1: bezel 100, face 93, hub 14, needle
    ''' 88.
    ''' </summary>
    Public Sub Draw(ByVal x As Integer, ByVal y As Integer, ByVal scale As Double)
        Dim radius As Integer
        radius = 100 * scale
        g.FillEllipse(New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(87, 85, 99)), x - radius, y - radius, radius * 2, radius * 2)
        radius = radius * 0.93
        g.FillEllipse(New System.Drawing.SolidBrush(backgroundColor), x - radius, y - radius, radius * 2, radius * 2)
        Dim radiusHolder As Integer = radius * 0.15
        g.FillEllipse(Brushes.Yellow, x - radiusHolder, y - radiusHolder, radiusHolder * 2, radiusHolder * 2)
        DrawRedLineSection(x, y, Me.startRedLineRange, Me.endRedLineRange, Me.startRange, Me.endRange, radius)
        DrawNumbers(x, y, radius, startRange, endRange, Me.numberCount, scale)
        ' Angle 0 points straight down because y grows downward, and the scale sweeps 320 degrees
        ' from 20 to 340, leaving a 40-degree gap at the bottom. Example: value 4000, valueScale 1
        ' and range 0 to 8000 give 4000 / 8000 * 320 + 20 = 180, straight up.
        Dim needleAngle As Double = (value / valueScale - startRange) / (endRange - startRange) * 320 + 20
        radius = radius * 0.95
        DrawNeedle(x, y, needleAngle, radius)
        DrawText(x, y, line1, line2, line3, scale)
    End Sub

End Class
