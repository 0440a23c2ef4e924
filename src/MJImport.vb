''' <summary>
''' Converts a text map with ten load bins, ten speed bins and up to ten advance rows into a 16×16
''' advance map, prints both maps and stores the result in a Map. StartImport reads the file and
''' parses the bin and advance lines. InterpBins widens each ten-entry axis to sixteen.
''' FillRealCells places the parsed cells where their bin values reappear. WorkonCells fills the
''' remaining MagicNumber cells by repeated nearest-neighbour interpolation. Every step works on the
''' shared class-level arrays, so they must run in that order.
''' </summary>
Public Class MJImport
    Const MagicNumber As Integer = 999
    ''' <summary>
    ''' Parsed axis bins; after InterpBins they hold the widened sixteen-entry axes.
    ''' </summary>
    Dim MJRPMArray(0 To 15) As Short
    Dim MJLOADArray(0 To 15) As Short
    ''' <summary>
    ''' Copies of the first ten parsed bins, kept because InterpBins writes its result back into the
    ''' arrays it reads; used for cell lookups and the source printout.
    ''' </summary>
    Dim MJORIGRPMArray(0 To 15) As Short
    Dim MJORIGLOADArray(0 To 15) As Short
    ''' <summary>
    ''' Widened axes that index the columns (speed) and rows (load) of NDMapArray.
    ''' </summary>
    Dim NDRPMArray(0 To 15) As Short
    Dim NDLOADArray(0 To 15) As Short
    ''' <summary>
    ''' Result map, row-major: cell (row, col) is at row*16+col.
    ''' </summary>
    Dim NDMapArray(0 To 255) As Short
    ''' <summary>
    ''' Parsed advance values laid end to end; FillRealCells reads it as ten values per load row.
    ''' </summary>
    Dim MJMapArray(0 To 143) As Short


    Sub StartImport(ByVal filename As String, ByRef ControlMap As Map)

        Dim I As Integer


        ' These arrays are class fields, so zeroing keeps bins from an earlier import out of
        ' entries the file does not set.
        For T As Integer = 0 To 15
            MJRPMArray(T) = 0
            MJLOADArray(T) = 0
        Next

        'INPUT MAP, fill RPM & LOAD Axis
        'Read entire file to buffer
        Dim buffer(0 To 50) As String
        Dim linenumber As Int64 = 1
        Dim tempV As Char = ""
        Dim holderV As String = ""
        Dim arrpositionV As Int64 = 0

        Using reader As New System.IO.StreamReader(filename)
            Dim inputline As String = ""

            While (reader.EndOfStream = False)
                inputline = reader.ReadLine
                ' Lines are stored from index 1, and linenumber ends one past the last line. The
                ' buffer grows to hold each line.
                ReDim Preserve buffer(linenumber)
                buffer(linenumber) = inputline
                linenumber += 1
            End While
        End Using


        'LOAD (Y AXIS)------------------------------------
        For CTR As Int64 = 1 To linenumber - 1
            If Mid(buffer(CTR), 1, 7) = "mapBins" Then
                arrpositionV = 0
                ' Parsing starts at character 9, past the seven-letter name and one separator;
                ' running to one past the line's length lets the final group of digits be stored.
                For CTR2 As Integer = 9 To Len(buffer(CTR)) + 1
                    tempV = Mid(buffer(CTR), CTR2, 1)
                    ' Each non-digit character closes a value and stores the digits held, if
                    ' any, so a separator may be more than one character.
                    If (IsNumeric(tempV) And Not CTR2 = (Len(buffer(CTR)) + 1)) Then
                        holderV &= tempV
                    ElseIf holderV <> "" Then
                        MJLOADArray(arrpositionV) = Val(holderV)
                        arrpositionV += 1
                        holderV = ""
                    End If
                Next
            End If

        Next
        '--------------------------------------------------

        'RPM (X AXIS)-------------------------------------
        For CTR As Int64 = 1 To linenumber - 1
            If Mid(buffer(CTR), 1, 7) = "rpmBins" Then
                arrpositionV = 0
                holderV = ""
                For CTR2 As Integer = 9 To Len(buffer(CTR)) + 1 'skips text
                    tempV = Mid(buffer(CTR), CTR2, 1)
                    If (IsNumeric(tempV) And Not CTR2 = (Len(buffer(CTR)) + 1)) Then
                        holderV &= tempV
                    ElseIf holderV <> "" Then
                        ' Speed values are scaled by 100: a field of 35 becomes 3500.
                        MJRPMArray(arrpositionV) = Val(holderV * 100)
                        arrpositionV += 1
                        holderV = ""
                    End If
                Next
            End If
        Next
        '--------------------------------------------------

        Dim mapnumber = 0
        ' Not reset per row, so advance rows are laid end to end; with ten values per row,
        ' advance3 starts at index 30.
        arrpositionV = 0
        For CTR As Int64 = 1 To linenumber - 1
            ' Only the next expected row matches, so rows must appear as advance0, advance1 and so
            ' on, in file order; the eight-character test admits single digits only, so at most
            ' advance0 to advance9 are read.
            If Mid(buffer(CTR), 1, 8) = "advance" & mapnumber Then
                mapnumber += 1
                holderV = ""
                ' Starts past the eight-character row name and one separator.
                For CTR2 As Integer = 10 To Len(buffer(CTR)) + 1
                    tempV = Mid(buffer(CTR), CTR2, 1)
                    If (IsNumeric(tempV) And Not CTR2 = (Len(buffer(CTR)) + 1)) Then
                        holderV &= tempV
                    ElseIf holderV <> "" Then
                        MJMapArray(arrpositionV) = Val(holderV)
                        arrpositionV += 1
                        holderV = ""
                    End If
                Next
            End If
        Next


        ' MagicNumber marks a cell still to be filled; CountMagics and the neighbour scans treat
        ' any cell holding 999 as unknown.
        For I = 0 To 255
            NDMapArray(I) = MagicNumber
        Next

        'set bins and new array for interpolation
        For I = 0 To 9
            MJORIGLOADArray(I) = MJLOADArray(I)
            MJORIGRPMArray(I) = MJRPMArray(I)

        Next


        'MegaJolt to ND Interpolation-------------------------------------------
        InterpBins(MJLOADArray, NDLOADArray)
        InterpBins(MJRPMArray, NDRPMArray)
        FillRealCells()

        WorkonCells()
        'End MegaJolt to ND Interpolation--------------------


        'Print the Map!
        ConsolePrintMaps("Megajolt Start Map", 10, MJORIGRPMArray, MJORIGLOADArray, MJMapArray)
        ConsolePrintMaps("Converted Map", 16, NDRPMArray, NDLOADArray, NDMapArray)

        ' Short values widen into the Map's Integer arrays; only indices 0 to 15 are written.
        For I = 0 To 15
            ControlMap.LoadArray(I) = NDLOADArray(I)
            ControlMap.SpeedArray(I) = NDRPMArray(I)
        Next

        For I = 0 To 255
            ControlMap.AdvArray(I) = NDMapArray(I)
        Next
    End Sub

    Private Sub FillRealCells()
        'Put 4 corners into final map
        NDMapArray(0) = MJMapArray(0) 'upper left
        NDMapArray(255) = MJMapArray(99) 'lower right

        ' A cell gets a source value only when both its speed and load bin values occur among the
        ' saved original bins; its source index is speed position plus ten times load position.
        ' Example: speed at original position 2 and load at position 3 read MJMapArray(32). Cells
        ' at inserted bins keep MagicNumber.
        For ROW As Integer = 0 To 15
            For COL As Integer = 0 To 15
                If (Array.IndexOf(MJORIGRPMArray, NDRPMArray(COL)) > -1 And Array.IndexOf(MJORIGLOADArray, NDLOADArray(ROW)) > -1) Then
                    NDMapArray((ROW * 16) + COL) = MJMapArray(Array.IndexOf(MJORIGRPMArray, NDRPMArray(COL)) + (Array.IndexOf(MJORIGLOADArray, NDLOADArray(ROW)) * 10))
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' One unknown cell of NDMapArray, by row and column.
    ''' </summary>
    Private Structure WorkItem
        Public row As Integer
        Public col As Integer
    End Structure

    ''' <summary>
    ''' Scans left along the row for the nearest known cell and returns the column distance; 100,
    ''' beyond any real distance of at most 15, means none was found, including for column 0.
    ''' </summary>
    Private Function GetDistanceLeft(row As Integer, col As Integer) As Integer
        Dim dist As Integer = 100
        Dim curr As Integer
        If (col <> 0) Then
            curr = col - 1
            While (curr >= 0)
                If (NDMapArray(row * 16 + curr) <> MagicNumber) Then
                    dist = col - curr
                    Exit While
                End If
                curr -= 1
            End While
        End If
        Return dist
    End Function

    ''' <summary>
    ''' Mirror of GetDistanceLeft toward column 15.
    ''' </summary>
    Private Function GetDistanceRight(row As Integer, col As Integer) As Integer
        Dim dist As Integer = 100
        Dim curr As Integer
        If (col <> 15) Then
            curr = col + 1
            While (curr <= 15)
                If (NDMapArray(row * 16 + curr) <> MagicNumber) Then
                    dist = curr - col
                    Exit While
                End If
                curr += 1
            End While
        End If
        Return dist
    End Function

    ''' <summary>
    ''' Here "above" means increasing row index; returns the row distance to the nearest known cell,
    ''' or 100 if none.
    ''' </summary>
    Private Function GetDistanceAbove(row As Integer, col As Integer) As Integer
        Dim dist As Integer = 100
        Dim curr As Integer
        If (row <> 15) Then
            curr = row + 1
            While (curr <= 15)
                If (NDMapArray(curr * 16 + col) <> MagicNumber) Then
                    dist = curr - row
                    Exit While
                End If
                curr += 1
            End While
        End If
        Return dist
    End Function

    ''' <summary>
    ''' Mirror of GetDistanceAbove toward row 0.
    ''' </summary>
    Private Function GetDistanceBelow(row As Integer, col As Integer) As Integer
        Dim dist As Integer = 100
        Dim curr As Integer
        If (row <> 0) Then
            curr = row - 1
            While (curr >= 0)
                If (NDMapArray(curr * 16 + col) <> MagicNumber) Then
                    dist = row - curr
                    Exit While
                End If
                curr -= 1
            End While
        End If
        Return dist
    End Function

    ''' <summary>
    ''' Counts known cells directly left and right, and directly up and down, and returns the larger
    ''' count, so the result is 0, 1 or 2; a cell with one known neighbour on each axis scores 1.
    ''' </summary>
    Private Function GetKnownNeighborsInDirection(row As Integer, col As Integer)
        Dim counter As Integer = Nothing
        If (col <> 0) Then
            If (NDMapArray(row * 16 + col - 1) <> MagicNumber) Then
                counter += 1
            End If
        End If
        If (col <> 15) Then
            If (NDMapArray(row * 16 + col + 1) <> MagicNumber) Then
                counter += 1
            End If
        End If

        Dim counter2 As Integer = Nothing
        If (row <> 0) Then
            If (NDMapArray((row - 1) * 16 + col) <> MagicNumber) Then
                counter2 += 1
            End If
        End If
        If (row <> 15) Then
            If (NDMapArray((row + 1) * 16 + col) <> MagicNumber) Then
                counter2 += 1
            End If
        End If
        Return Math.Max(counter2, counter)
    End Function

    ''' <summary>
    ''' Relative position of value between little and big: 2000 between 1500 and 2500 gives 0.5;
    ''' values outside the range give fractions below 0 or above 1.
    ''' </summary>
    Private Function GetFraction(little As Double, big As Double, value As Double) As Double
        Dim fraction As Double = (value - little) / (big - little)
        Debug.WriteLine("Fraction calc: " & little & " - " & value & " - " & big & " is: " & fraction)
        Return fraction
    End Function

    ''' <summary>
    ''' Linear interpolation, rounded to Short on return: v1 = 10, v2 = 20, fraction 0.5 gives 15.
    ''' </summary>
    Private Function InterpolateWithFraction(v1 As Double, v2 As Double, fraction As Double) As Short
        Return ((v2 - v1) * fraction) + v1
    End Function

    ''' <summary>
    ''' Fills one cell from the nearest known cells on one axis. If only one side has a known value,
    ''' that value is copied; otherwise the value is weighted by bin position. Example: speed bins
    ''' 1000, 1500, 2000 with known cells 10 and 20 at the ends give 15 in the middle.
    ''' </summary>
    Private Sub ProcessElem(ByRef workItem As WorkItem, horizontal As Boolean)
        Dim row As Integer = workItem.row
        Dim col As Integer = workItem.col
        Dim distAbove As Integer
        Dim distBelow As Integer
        Dim distLeft As Integer
        Dim distRight As Integer
        Dim scaleUp As Integer
        Dim scaleDown As Integer
        If (horizontal) Then
            distLeft = GetDistanceLeft(row, col)
            distRight = GetDistanceRight(row, col)
            ' Positions of the nearest known cells on each side; a sentinel distance of 100 puts
            ' one out of range, so the branches below read only the side that was found.
            scaleUp = col - distLeft
            scaleDown = col + distRight
            If (distLeft = 100) Then
                NDMapArray((row * 16) + col) = NDMapArray((row * 16) + scaleDown)
            ElseIf (distRight = 100) Then
                NDMapArray((row * 16) + col) = NDMapArray((row * 16) + scaleUp)
            Else
                Dim fraction As Double = GetFraction(NDRPMArray(scaleUp), NDRPMArray(scaleDown), NDRPMArray(col))
                NDMapArray((row * 16) + col) = InterpolateWithFraction(NDMapArray((row * 16) + scaleUp), NDMapArray((row * 16) + scaleDown), fraction)
            End If
        Else
            ' Vertical mode weights by the load bins instead.
            distBelow = GetDistanceBelow(row, col)
            distAbove = GetDistanceAbove(row, col)
            scaleUp = row - distBelow
            scaleDown = row + distAbove
            If (distBelow = 100) Then
                NDMapArray((row * 16) + col) = NDMapArray((scaleDown * 16) + col)
            ElseIf (distAbove = 100) Then
                NDMapArray((row * 16) + col) = NDMapArray((scaleUp * 16) + col)
            Else
                Dim fraction As Double = GetFraction(NDLOADArray(scaleUp), NDLOADArray(scaleDown), NDLOADArray(row))
                NDMapArray((row * 16) + col) = InterpolateWithFraction(NDMapArray((scaleUp * 16) + col), NDMapArray((scaleDown * 16) + col), fraction)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Cells are written as the loop runs, so later cells in the list can use values filled by
    ''' earlier ones.
    ''' </summary>
    Private Sub ProcessListElements(ByRef list As System.Collections.Generic.List(Of WorkItem))
        For Each workItem As WorkItem In list
            Dim row As Integer = workItem.row
            Dim col As Integer = workItem.col
            ' Picks the axis whose nearest known cells are closer in total; ties go vertical, as
            ' does a row with nothing known (sum 200). Example: left 1 + right 1 = 2 against above
            ' 1 + below 3 = 4 chooses horizontal.
            If (GetDistanceLeft(row, col) + GetDistanceRight(row, col)) < (GetDistanceAbove(row, col) + GetDistanceBelow(row, col)) Then
                ProcessElem(workItem, True)
            Else
                ProcessElem(workItem, False)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Debug dump of NDMapArray, one row per line.
    ''' </summary>
    Private Sub PrintMap()
        Debug.WriteLine("Map:")
        For row As Integer = 0 To 15
            For col As Integer = 0 To 15
                Debug.Write(NDMapArray((row * 16) + col) & vbTab)
            Next
            Debug.WriteLine("")
        Next
    End Sub

    ''' <summary>
    ''' Number of cells still holding MagicNumber; zero ends WorkonCells.
    ''' </summary>
    Private Function CountMagics() As Integer
        Dim count As Integer
        For Each curr As Short In NDMapArray
            If (curr = MagicNumber) Then
                count = count + 1
            End If
        Next
        Return count
    End Function

    ''' <summary>
    ''' Fills every MagicNumber cell in passes. Each pass classifies the unknown cells by known
    ''' neighbours, processes only the best-supplied nonempty group, then recounts, so cells beside
    ''' more known values are filled before cells farther from them.
    ''' </summary>
    Private Sub WorkonCells()
        Dim TwoNeighborsList As System.Collections.Generic.List(Of WorkItem) = New System.Collections.Generic.List(Of WorkItem)()
        Dim OneNeighborsList As System.Collections.Generic.List(Of WorkItem) = New System.Collections.Generic.List(Of WorkItem)()
        Dim ZeroNeighborsList As System.Collections.Generic.List(Of WorkItem) = New System.Collections.Generic.List(Of WorkItem)()
        Dim MagicsLeft As Integer = CountMagics()
        Do
            ZeroNeighborsList.Clear()
            OneNeighborsList.Clear()
            TwoNeighborsList.Clear()
            Debug.WriteLine("Magics left " & MagicsLeft & ". Map at start of loop:")
            PrintMap()

            ' Collect items into lists.
            For index As Integer = 0 To NDMapArray.Length - 1
                Dim workItem As WorkItem
                workItem.row = index \ 16
                workItem.col = index Mod 16
                ' Known cells are skipped; only unknown cells are classified.
                If (NDMapArray((workItem.row * 16) + workItem.col) <> MagicNumber) Then
                    Continue For
                End If
                Select Case GetKnownNeighborsInDirection(index \ 16, index Mod 16)
                    Case 0
                        ZeroNeighborsList.Add(workItem)
                    Case 1
                        OneNeighborsList.Add(workItem)
                    Case 2
                        TwoNeighborsList.Add(workItem)
                    Case Else
                        Debug.Assert(False, "Incorrect number of known neighbors")
                End Select
            Next

            ' Only one group is handled per pass; the others are rebuilt on the next pass from the
            ' updated map.
            If (TwoNeighborsList.Count <> 0) Then
                ProcessListElements(TwoNeighborsList)
            ElseIf (OneNeighborsList.Count <> 0) Then
                ProcessListElements(OneNeighborsList)
            ElseIf (ZeroNeighborsList.Count <> 0) Then
                ProcessListElements(ZeroNeighborsList)
            Else
                Debug.Assert(False, "Why do we still have magics left?")
            End If
            MagicsLeft = CountMagics()
        Loop While (MagicsLeft > 0)

    End Sub

    ''' <summary>
    ''' Midpoint, rounded on conversion: 10 and 15 give 12.5, which CShort rounds to even, 12.
    ''' </summary>
    Private Function Interpolate(V1 As Int16, V2 As Int16) As Int16
        Return CShort(CShort(V2 - V1) / 2 + V1)
    End Function

    ''' <summary>
    ''' Prints a square table: a header of X-axis bins, then each row's Y bin followed by
    ''' MAPDimension cells read row-major from ZData.
    ''' </summary>
    Private Sub ConsolePrintMaps(ByVal Title As String, ByVal MAPDimension As Int16, ByRef Xaxis() As Int16, ByRef YAxis() As Int16, ByRef ZData() As Int16)
        Dim CTR As Integer
        Console.WriteLine()
        Console.WriteLine()
        Console.WriteLine("**** PRINTING MAP: " & Title & " ****")

        Console.Write(vbTab)

        For CTR = 0 To MAPDimension - 1
            Console.Write(Xaxis(CTR) & vbTab)
        Next

        For CTR = 0 To MAPDimension - 1
            Console.WriteLine()
            Console.Write(YAxis(CTR) & vbTab)
            For CTR2 As Integer = 0 To MAPDimension - 1
                Console.Write(ZData(CTR2 + (MAPDimension * CTR)) & "  " & vbTab)
            Next
        Next
    End Sub

    ''' <summary>
    ''' Widens a ten-entry ascending axis to sixteen by inserting, six times, the midpoint of the
    ''' largest gap between neighbouring bins. For ascending bins the originals are kept, and the
    ''' last, InputList(9), ends at position 15. Example: if the largest gap lies between 80 and
    ''' 100, 90 goes in after 80 and later entries shift right.
    ''' </summary>
    Private Sub InterpBins(ByRef InputList() As Int16, ByRef OutputList() As Int16)
        Dim Temp(0 To 16) As Int16
        Dim Max As Integer
        Dim Secondmax As Int16
        Dim FirstPos As Int16
        Dim SecondPos As Int16
        Dim Index As Integer

        ' The rebuild below writes only up to position 14, so the last original bin stays at 15.
        OutputList(15) = InputList(9) 'not interpolating that far
        For I As Integer = 0 To 9
            OutputList(I) = InputList(I)
        Next



        Dim Diff(0 To 16) As Integer

        Max = Diff.Max
        Secondmax = 0
        FirstPos = 0
        SecondPos = 0

        For factor As Integer = 0 To 5
            ' Gaps cover the entries filled so far (ten plus those already inserted) and one step
            ' beyond.
            For CTR As Integer = 0 To 9 + factor
                Diff(CTR) = (InputList(CTR + 1)) - (InputList(CTR))
            Next
            Max = Diff.Max
            Secondmax = 0

            For CTR As Integer = 0 To 8 + factor
                ' On a tie, each matching gap rebuilds the output from InputList, so the last one
                ' found wins.
                If Diff(CTR) = Diff.Max Then
                    Secondmax = 0
                    For CTR2 As Integer = 0 To CTR
                        OutputList(CTR2) = InputList(CTR2)
                        Secondmax += 1
                    Next
                    ' Secondmax is now CTR + 1, so the midpoint lands right after the gap's lower
                    ' bin.
                    OutputList(Secondmax) = (Diff.Max / 2) + OutputList(CTR)
                    For CTR2 As Integer = Secondmax + 1 To 15 - 1
                        OutputList(CTR2) = InputList(CTR2 - 1)
                    Next
                    Index = CTR
                End If
            Next


            ' Written back so the next pass works on the widened list.
            For I = 0 To 15
                InputList(I) = OutputList(I)
            Next

            Diff(Index) = 0
        Next
    End Sub

End Class
