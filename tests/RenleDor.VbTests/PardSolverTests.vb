Imports System.Reflection

''' <summary>Runs PardSolver64bit's Sub Main on temp1.dat and temp2.dat written into the RenleDor data folder.</summary>
Public Class PardSolverTests

    ''' <summary>
    ''' The solver's input and output files sit in this shared folder under common application data,
    ''' so every test run reads and writes the same temp*.dat names.
    ''' </summary>
    Private Shared ReadOnly Folder As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "RenleDor")

    ''' <summary>
    ''' File.Create below needs the folder to exist.
    ''' </summary>
    Public Sub New()
        Directory.CreateDirectory(Folder)
    End Sub

    ''' <summary>Writes the upper triangle of a symmetric matrix in one-based compressed rows, and the right-hand side.</summary>
    Private Shared Sub WriteSystem(upper(,) As Double, rhs() As Double)
        Dim n = rhs.Length
        ' For the stiffness matrix below, row 0 keeps columns 1, 2 and 4, so ia becomes 1, 4, 6,
        ' 8, 9 with 8 entries; a zero upper entry, even on the diagonal, is left out.
        Dim ia As New List(Of Integer) From {1}, ja As New List(Of Integer), values As New List(Of Double)
        For i = 0 To n - 1
            For j = i To n - 1
                If upper(i, j) <> 0 Then ja.Add(j + 1) : values.Add(upper(i, j))
            Next
            ia.Add(ja.Count + 1)
        Next
        Using w As New BinaryWriter(File.Create(Path.Combine(Folder, "temp1.dat")))
            ' Header: the size, the length of ia and the number of stored entries, each as an
            ' Int32.
            w.Write(n) : w.Write(n + 1) : w.Write(ja.Count)
            ia.ForEach(Sub(v) w.Write(v))
            ja.ForEach(Sub(v) w.Write(v))
            values.ForEach(Sub(v) w.Write(v))
        End Using
        Using w As New BinaryWriter(File.Create(Path.Combine(Folder, "temp2.dat")))
            ' Each right-hand-side value takes 8 bytes.
            For Each v In rhs : w.Write(v) : Next
        End Using
    End Sub

    Private Shared Sub RunSolver()
        Try
            ' Main is run in this process, so it reads and writes the same folder.
            Assembly.Load("PardSolver64bit").EntryPoint.Invoke(Nothing, Nothing)
        Catch ex As TargetInvocationException
            ' Unwrapping lets Assert.Throws see the solver's own exception type.
            Throw ex.InnerException
        End Try
    End Sub

    Private Shared Function Output(name As String) As String
        Return Path.Combine(Folder, name)
    End Function

    <Fact>
    Public Sub SolvesAWellPosedSystemAndClearsAnEarlierRun()
        ' A successful run must remove the error output of an earlier run.
        File.WriteAllText(Output("temp3.dat"), "stale")
        ' x = (1, -2, 3, 0.5) for this symmetric stiffness matrix; the first pivot needs an interchange.
        Dim k(,) As Double = {{1, 4, 0, 2}, {0, 3, 1, 0}, {0, 0, 5, 1}, {0, 0, 0, 6}}
        ' Each term is the full symmetric row times x; row 2, for example, is 1·(−2) + 5·3 + 1·0.5
        ' = 13.5.
        WriteSystem(k, {1 - 8 + 1, 4 - 6 + 3, -2 + 15 + 0.5, 2 + 3 + 3})
        RunSolver()
        Assert.False(File.Exists(Output("temp3.dat")))
        Dim bytes = File.ReadAllBytes(Output("temp4.dat"))
        ' Four doubles of 8 bytes each.
        Assert.Equal(32, bytes.Length)
        Dim expected() As Double = {1, -2, 3, 0.5}
        For i = 0 To 3
            Assert.Equal(expected(i), BitConverter.ToDouble(bytes, 8 * i), 9)
        Next
    End Sub

    <Fact>
    Public Sub ASingularSystemWritesTheSolverCodes()
        File.WriteAllText(Output("temp4.dat"), "stale")
        ' Every row of the full matrix is a multiple of (1, 2, 3), so the system is singular.
        WriteSystem({{1, 2, 3}, {0, 4, 6}, {0, 0, 9}}, {1, 2, 3})
        RunSolver()
        Assert.False(File.Exists(Output("temp4.dat")))
        Dim bytes = File.ReadAllBytes(Output("temp3.dat"))
        ' 264 bytes hold 66 Int32 values: two leading codes, then iParam starting at byte 8.
        Assert.Equal(264, bytes.Length)
        Assert.True(BitConverter.ToInt32(bytes, 0) < 0)
        Assert.Equal(2, BitConverter.ToInt32(bytes, 4))
        ' iParam(0), (1) and (9) as Main set them.
        Assert.Equal({1, 2}, {BitConverter.ToInt32(bytes, 8), BitConverter.ToInt32(bytes, 12)})
        Assert.Equal(8, BitConverter.ToInt32(bytes, 8 + 4 * 9))
    End Sub

    <Fact>
    Public Sub AShortInputThrowsBeforeAnyOutput()
        WriteSystem({{2, 0}, {0, 2}}, {1, 1})
        ' Only one double where two are needed, so reading ends early.
        File.WriteAllBytes(Output("temp2.dat"), New Byte(7) {})
        File.WriteAllText(Output("temp4.dat"), "stale")
        Assert.Throws(Of EndOfStreamException)(Sub() RunSolver())
        File.Delete(Output("temp2.dat"))
        ' With temp2.dat gone, the solver fails on opening the file.
        Assert.Throws(Of FileNotFoundException)(Sub() RunSolver())
        Assert.False(File.Exists(Output("temp3.dat")))
        Assert.False(File.Exists(Output("temp4.dat")))
    End Sub

End Class
