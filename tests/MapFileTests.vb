Imports System.IO
Imports System.Reflection
Imports PridaLio

''' <summary>
''' Round-trips maps through an INI file with a unique name in the temp folder. The test writes it
''' with frmMain.WriteIni and reads it through the private Import_Map and ReadINI by reflection. The
''' Megajolt theory checks that MJImport widens a 10 × 10 sample to 16 × 16, both as written and
''' with padded separators. Dispose removes the file after each test.
''' </summary>
Public Class MapFileTests
    Implements IDisposable

    Private ReadOnly form As New frmMain
    Private ReadOnly file As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString() & ".obveria")

    Private Function CallPrivate(name As String, ParamArray args As Object()) As Object
        Return GetType(frmMain).GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(form, args)
    End Function

    ' Writes the map's keys as Save_Map_To_File does: each value through Str, then a comma.
    Private Sub Save(map As Map)
        ' Str puts a leading space before non-negative numbers, so 5 is written as " 5,".
        Dim join = Function(values As IEnumerable(Of Integer)) String.Concat(values.Select(Function(v) Str(v) & ","))
        For part = 0 To 3
            ' The 256 advances are split over the keys MAP1 to MAP4, 64 to a key.
            form.WriteIni(file, "MAP", "MAP" & (part + 1), join(map.AdvArray.Skip(part * 64).Take(64)))
        Next
        form.WriteIni(file, "MAP", "LOADBINS", join(map.LoadArray.Take(16)))
        form.WriteIni(file, "MAP", "SPEEDBINS", join(map.SpeedArray.Take(16)))
        form.WriteIni(file, "ENGINECONFIG", "Load_Mode", "3")
    End Sub

    <Fact>
    Public Sub SaveThenOpenGivesTheSameMap()
        Dim saved As New Map
        For i = 0 To 255
            saved.AdvArray(i) = i
        Next
        For i = 0 To 15
            saved.LoadArray(i) = 5 + i * 15
            saved.SpeedArray(i) = 800 + i * 450
        Next
        Save(saved)

        Dim opened As New Map
        CallPrivate("Import_Map", file, opened)

        Assert.Equal(saved.AdvArray, opened.AdvArray)
        Assert.Equal(saved.LoadArray, opened.LoadArray)
        Assert.Equal(saved.SpeedArray, opened.SpeedArray)
        Assert.Equal(3, opened.Load_Mode)
    End Sub

    <Fact>
    Public Sub MissingKeysGiveTheDefaultAndLeaveEarlierValues()
        ' Only LOADBINS is written, with two values, so the other keys are missing.
        form.WriteIni(file, "MAP", "LOADBINS", " 7, 9,")
        Dim map As New Map
        map.AdvArray(0) = 33
        map.SpeedArray(0) = 1200

        CallPrivate("Import_Map", file, map)

        ' ReadINI returns the given default both for a missing key and for a missing file.
        Assert.Equal("none", CallPrivate("ReadINI", file, "MAP", "MAP1", "none"))
        Assert.Equal("none", CallPrivate("ReadINI", file & ".missing", "MAP", "LOADBINS", "none"))
        ' Entries past the written values come back as 0.
        Assert.Equal({7, 9, 0}, map.LoadArray.Take(3))
        ' Arrays whose keys are missing keep the values they had before the import.
        Assert.Equal(33, map.AdvArray(0))
        Assert.Equal(1200, map.SpeedArray(0))
    End Sub

    <Theory>
    <InlineData(False)>
    <InlineData(True)>
    Public Sub MegajoltMapWidensToSixteenBySixteen(padded As Boolean)
        Dim sample = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data", "megajolt-map.txt")
        If padded Then
            ' Two-character separators, one more ending each line, and over fifty lines.
            IO.File.WriteAllLines(file, IO.File.ReadAllLines(sample).Select(Function(line) line.Replace(",", ", ") & ",").Concat(Enumerable.Repeat("", 50)))
            sample = file
        End If
        Dim map As New Map
        Dim sourceLoads = {10, 20, 30, 40, 50, 60, 70, 80, 90, 100}
        Dim sourceSpeeds = {500, 1000, 1500, 2000, 2500, 3000, 3500, 4000, 5000, 6000}

        Call New MJImport().StartImport(sample, map)

        Dim loads = map.LoadArray.Take(16).ToArray()
        Dim speeds = map.SpeedArray.Take(16).ToArray()
        Assert.Equal(loads.OrderBy(Function(v) v), loads)
        Assert.Equal(speeds.OrderBy(Function(v) v), speeds)
        Assert.Subset(loads.ToHashSet(), sourceLoads.ToHashSet())
        Assert.Subset(speeds.ToHashSet(), sourceSpeeds.ToHashSet())
        For row = 0 To 15
            For col = 0 To 15
                Dim cell = map.AdvArray(row * 16 + col)
                Dim r = Array.IndexOf(sourceLoads, loads(row))
                Dim c = Array.IndexOf(sourceSpeeds, speeds(col))
                ' A widened bin that equals a source bin must keep that cell's value, for example
                ' load 30 (r = 2) and speed 4000 (c = 7) give 8 + 21 + 2 = 31.
                If r >= 0 AndAlso c >= 0 Then
                    ' The sample's advance at load bin r and speed bin c is 8 + 3c + r.
                    Assert.Equal(8 + 3 * c + r, cell)
                Else
                    Dim neighbours = {If(col > 0, map.AdvArray(row * 16 + col - 1), cell), If(col < 15, map.AdvArray(row * 16 + col + 1), cell),
                                      If(row > 0, map.AdvArray(row * 16 + col - 16), cell), If(row < 15, map.AdvArray(row * 16 + col + 16), cell)}
                    ' Any other cell must lie between the lowest and highest of its up to four
                    ' neighbours.
                    Assert.InRange(cell, neighbours.Min(), neighbours.Max())
                End If
            Next
        Next
    End Sub

    <Fact>
    Public Sub CancelledConvertShowsAndOffersNothing()
        form.Show()

        ' Convert opens exactly one dialog, and once it is closed nothing else appears.
        Assert.Single(Dialogs.Closed(Sub() form.TSNODIZImport.PerformClick()))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        form.Dispose()
        ' File.Delete does not throw when the file was never written.
        IO.File.Delete(file)
    End Sub

End Class
