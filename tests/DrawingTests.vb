Imports System.Reflection
Imports PridaLio

''' <summary>
''' Draws a Gauge on a 300 × 300 bitmap and graph3D surfaces into a PictureBox, then checks pixel
''' colours at chosen points. Gauge pixels are found by angle and radius from the centre through At.
''' The surface's private points field is read by reflection to see the result of Increase_MAP.
''' </summary>
Public Class DrawingTests

    ' The colour at angle degrees and radius r from the dial's centre, as Gauge turns its points.
    Private Shared Function At(bitmap As Bitmap, angle As Double, r As Double) As Color
        Dim radians = angle * Math.PI / 180
        ' Angle 0 points straight down from (150, 150) and 90 points left, so angles grow
        ' clockwise on screen.
        Return bitmap.GetPixel(CInt(150 - r * Math.Sin(radians)), CInt(150 + r * Math.Cos(radians)))
    End Function

    <Fact>
    Public Sub GaugeScaleStartsAtTheRangeStart()
        Using bitmap As New Bitmap(300, 300), g = Graphics.FromImage(bitmap)
            ' 1000 to 2000, red from 1500: the band runs from 180 to 340 degrees.
            Dim gauge As New Gauge(0, 1000, 2000, 250, 1500, 2000, Color.White, "", "", "", g)
            gauge.SetValueScale(0.5)
            gauge.SetValue(500)
            gauge.Draw(150, 150, 1)

            Assert.Equal(Color.FromArgb(10, 1, 192).ToArgb(), At(bitmap, 20, 45).ToArgb())
            ' 160 degrees per 500 puts 1000 at 20 degrees, so 320 lies inside the red band from
            ' 180 to 340 and 160 lies outside it.
            Assert.Equal(Color.Red.ToArgb(), At(bitmap, 320, 92).ToArgb())
            Assert.NotEqual(Color.Red.ToArgb(), At(bitmap, 160, 92).ToArgb())

            ' A band of a hundredth of the scale still shows.
            Call New Gauge(0, 0, 1000, 250, 990, 1000, Color.White, "", "", "", g).Draw(150, 150, 1)
            ' If the scale again spans 20 to 340 degrees, the band from 990 to 1000 covers 336.8
            ' to 340, and 338.6 falls inside it.
            Assert.Equal(Color.Red.ToArgb(), At(bitmap, 338.6, 92).ToArgb())
        End Using
    End Sub

    Private Shared Function Surface(columns As Integer, rows As Integer, advance As Func(Of Integer, Integer, Integer), picture As PictureBox) As graph3D
        Dim speeds = Enumerable.Range(0, columns).Select(Function(c) 500 + c * 500).ToArray()
        Dim loads = Enumerable.Range(0, rows).Select(Function(r) 10 + r * 6).ToArray()
        ' Advances are laid out row by row: index i is column i Mod columns and row i \ columns.
        Dim advances = Enumerable.Range(0, columns * rows).Select(Function(i) advance(i Mod columns, i \ columns)).ToArray()
        Return New graph3D(picture, speeds, loads, advances, "Speed", "Load", "Advance")
    End Function

    <Fact>
    Public Sub SurfaceDrawsGridsOfAnyShape()
        Using picture As New PictureBox With {.Width = 400, .Height = 300}
            ' Neither call asserts anything. It checks that a 10 × 10 grid and a flat 16 × 16 grid
            ' draw without throwing.
            Surface(10, 10, Function(c, r) 10 + c + r, picture).Draw(False)
            Surface(16, 16, Function(c, r) 20, picture).Draw(False)

            ' 20 speeds by 12 loads, the two highest load rows at the top of the colour scale.
            Dim wide = Surface(20, 12, Function(c, r) If(r >= 10, 40, 10), picture)
            wide.Draw(False)
            Dim image = CType(picture.Image, Bitmap)
            Dim top = Color.FromArgb(255, 64, 0).ToArgb()
            ' Every one of the 120,000 pixels is scanned, looking for at least one in the top
            ' colour.
            Assert.Contains(Enumerable.Range(0, 400 * 300), Function(i) image.GetPixel(i Mod 400, i \ 400).ToArgb() = top)

            wide.Increase_MAP(3, 2)
            Dim points = CType(GetType(graph3D).GetField("points", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(wide), graph3D.PointClass())
            ' Index 2 × 20 + 3 = 43 is row 2, column 3. It started at 10 because row 2 is below
            ' 10, so one step up gives 11.
            Assert.Equal(11, points(2 * 20 + 3).originalZ)
        End Using
    End Sub

End Class
