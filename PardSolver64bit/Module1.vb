' Reads a sparse linear system and its right-hand side from binary files in a common application
' data folder. It solves the system through a native sparse direct solver and writes either the
' solution or an error record back to that folder. Main calls the native entry points in a fixed
' order: reorder, factor, back-substitute, then release. All four share the handle array
' hMemHandle and the parameter array iParam, which the native side may read and update.
Imports System.Runtime.InteropServices
Module Module1

    ' performs renumbering and memory allocation
    <DllImport("MathLibMKL112014.DLL", _
      EntryPoint:="PARDISO_REORDERDOTNET", ExactSpelling:=True, _
      CharSet:=CharSet.Ansi, SetLastError:=True)> _
    Public Sub PARDISO_REORDER( _
    <[In](), Out()> ByVal pt() As Integer, _
    <[In](), Out()> ByVal ia() As Integer, _
    <[In](), Out()> ByVal ja() As Integer, _
    <[In](), Out()> ByVal A() As Double, _
    ByRef numeq As Integer, _
    ByRef num_nonzero As Integer, _
    ByRef numeq1 As Integer, _
    ByRef ErrorNumber As Integer, _
    <[In](), Out()> ByVal iparm() As Integer)

    End Sub

    ' performs factorization
    <DllImport("MathLibMKL112014.DLL", _
     EntryPoint:="PARDISO_FACTORDOTNET", ExactSpelling:=True, _
     CharSet:=CharSet.Ansi, SetLastError:=True)> _
   Public Sub PARDISO_FACTOR( _
   <[In](), Out()> ByVal pt() As Integer, _
   <[In](), Out()> ByVal ia() As Integer, _
   <[In](), Out()> ByVal ja() As Integer, _
   <[In](), Out()> ByVal A() As Double, _
   ByRef numeq As Integer, _
   ByRef num_nonzero As Integer, _
   ByRef numeq1 As Integer, _
   ByRef ErrorNumber As Integer, _
   <[In](), Out()> ByVal iparm() As Integer)

    End Sub

    ' releases the solver storage 
    <DllImport("MathLibMKL112014.DLL", _
    EntryPoint:="PARDISO_RELEASEDOTNET", ExactSpelling:=True, _
    CharSet:=CharSet.Ansi, SetLastError:=True)> _
    Public Sub PARDISO_RELEASE( _
    <[In](), Out()> ByVal pt() As Integer, _
    ByRef numeq As Integer, _
    ByRef ErrorNumber As Integer, _
     <[In](), Out()> ByVal iparm() As Integer)

    End Sub

    ' performs back substitute
    <DllImport("MathLibMKL112014.DLL", _
     EntryPoint:="PARDISO_BACKSUBDOTNET", ExactSpelling:=True, _
     CharSet:=CharSet.Ansi, SetLastError:=True)> _
   Public Sub PARDISO_BACKSUB( _
   <[In](), Out()> ByVal pt() As Integer, _
   <[In](), Out()> ByVal ia() As Integer, _
   <[In](), Out()> ByVal ja() As Integer, _
   <[In](), Out()> ByVal A() As Double, _
   ByRef numeq As Integer, _
   ByRef num_nonzero As Integer, _
   ByRef numeq1 As Integer, _
   ByRef ErrorNumber As Integer, _
   <[In](), Out()> ByVal rhs() As Double, _
   <[In](), Out()> ByVal SolvX() As Double, _
   <[In](), Out()> ByVal iparm() As Integer)

    End Sub

    Sub Main()
        Dim iRowInd() As Integer
        Dim iNNZ As Integer
        Dim iColInd() As Integer
        Dim dValue() As Double
        Dim ErrorNumber As Integer
        Dim r As Integer
        Dim iParam() As Integer
        Dim numeq As Integer, numeq1 As Integer

        Dim startup As String
        startup = System.IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "RenleDor")

        ' Later paths are built by string concatenation rather than Path.Combine, so without a
        ' trailing separator the names would run together, as in "RenleDortemp3.dat".
        If Not startup.EndsWith("\") Then
            startup += "\"
        End If

        'If they sit there then delete these files.
        If System.IO.File.Exists(startup & "temp3.dat") Then
            System.IO.File.Delete(startup & "temp3.dat")
        End If
        If System.IO.File.Exists(startup & "temp4.dat") Then
            System.IO.File.Delete(startup & "temp4.dat")
        End If

        Dim ErrNum As Integer = 0

        '! Set parameters to default values
        ReDim iParam(63)
        iParam(0) = 1
        ' Every entry other than index 0 is zeroed, so only the entries set just below differ from
        ' zero.
        For r = 1 To 63
            iParam(r) = 0
        Next

        iParam(0) = 1   '! Don't use default values
        iParam(1) = 2
        iParam(9) = 8   '! Perturb the pivot elements with 1.0E-n
        iParam(26) = 1
        iParam(59) = 2

        ' temp1.dat holds three Int32 values (numeq, numeq1, iNNZ), then numeq1 Int32 values, iNNZ
        ' Int32 values and iNNZ doubles. For example, numeq=3, numeq1=4 and iNNZ=5 give
        ' 12+16+20+40=88 bytes.
        Dim memstr1 As New System.IO.FileStream(startup & "temp1.dat", IO.FileMode.Open, IO.FileAccess.Read)
        Dim filer As New System.IO.BinaryReader(memstr1)

        numeq = filer.ReadInt32
        numeq1 = filer.ReadInt32
        iNNZ = filer.ReadInt32

        ' ReDim takes the upper bound, so numeq1-1 yields exactly numeq1 elements. The numeq1
        ' array is passed to the solver as ia and the iNNZ array as ja.
        ReDim iColInd(numeq1 - 1)

        For r = 0 To numeq1 - 1
            iColInd(r) = filer.ReadInt32
        Next r

        ReDim iRowInd(iNNZ - 1)
        For r = 0 To iNNZ - 1
            iRowInd(r) = filer.ReadInt32
        Next r

        ReDim dValue(iNNZ - 1)
        For r = 0 To iNNZ - 1
            dValue(r) = filer.ReadDouble
        Next r

        memstr1.Close()

        ' temp2.dat has no header and holds numeq doubles in order, so numeq=3 reads 24 bytes.
        Dim memstr2 As New System.IO.FileStream(startup & "temp2.dat", IO.FileMode.Open, IO.FileAccess.Read)
        Dim filer2 As New System.IO.BinaryReader(memstr2)
        Dim FRC(numeq - 1) As Double
        For r = 0 To numeq - 1
            FRC(r) = filer2.ReadDouble
        Next r

        memstr2.Close()

        Dim dSoln(numeq - 1) As Double
        ' The 64-entry handle starts zeroed and is passed unchanged to every later native call,
        ' including release, which uses it to free the solver storage.
        Dim hMemHandle(63) As Integer
        ' A nonzero ErrNum from any stage jumps to PardisoError. ErrorNumber records which stage
        ' failed: 1 for reorder, 2 for factor, 3 for back-substitution.
        PARDISO_REORDER(hMemHandle, iColInd, iRowInd, dValue, numeq, iNNZ, numeq1, ErrNum, iParam)

        If ErrNum <> 0 Then
            ' ! Reordering problem
            ErrorNumber = 1
            GoTo PardisoError
        End If

        ' Factorization
        PARDISO_FACTOR(hMemHandle, iColInd, iRowInd, dValue, numeq, iNNZ, numeq1, ErrNum, iParam)

        If ErrNum <> 0 Then
            ' !Unable to factorize
            ErrorNumber = 2
            GoTo PardisoError
        End If

        ' Solve for one right-hand side with computed factorization
        PARDISO_BACKSUB(hMemHandle, iColInd, iRowInd, dValue, numeq, iNNZ, numeq1, ErrNum, FRC, dSoln, iParam)
        If ErrNum <> 0 Then
            ' !BackSolve Error
            ErrorNumber = 3
            GoTo PardisoError
        End If

        ' The solution file is reached only when all three stages returned zero. It holds numeq
        ' doubles with no header.
        Dim OFile4 As New System.IO.FileStream(startup & "temp4.dat", IO.FileMode.Create, IO.FileAccess.Write)
        Dim writer4 As New System.IO.BinaryWriter(OFile4)
        For r = 0 To numeq - 1
            writer4.Write(dSoln(r))
        Next r

        OFile4.Close()

PardisoError:
        ' The error record is ErrNum, ErrorNumber, then all 64 iParam entries as Int32, which
        ' makes 264 bytes.
        If ErrNum <> 0 Then
            '!Write error message to a file
            Dim OFile3 As New IO.FileStream(startup & "temp3.dat", IO.FileMode.Create, IO.FileAccess.Write)
            Dim writer3 As New IO.BinaryWriter(OFile3)
            writer3.Write(ErrNum)
            writer3.Write(ErrorNumber)

            For r = 0 To 63
                writer3.Write(iParam(r))
            Next
            OFile3.Close()
        End If
        ' Release runs after success and after every failure except ErrNum = -1. ErrNum is passed
        ' ByRef, so release may overwrite it.
        If Not ErrNum = -1 Then
            PARDISO_RELEASE(hMemHandle, numeq, ErrNum, iParam)
        End If
    End Sub

End Module
