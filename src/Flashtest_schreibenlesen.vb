' Writes test data to a drive path held in ziel, reads it back, counts bytes that differ from the
' shared value testbyte, and reports progress through the class events; Formatieren formats a
' drive by running format.com. The caller sets the public fields first: menge as the total byte
' count, dateigröße as the block size, sektorgröße as the chunk size and Blockmenge as the file
' count. Daten_Schreiben picks testbyte and writes ziel.000. speichertest_schreiben writes
' numbered files ziel.001, ziel.002 and so on, filled with testbyte, through unbuffered Win32
' calls, and speichertest_lesen checks them. The buffer byte1, FileHandle, CF_x, CFresponse and
' the counters i and ss are instance fields shared by every method, so two tests must not run at
' once on one instance. Errors go to On Error handlers that report through refresh_status instead
' of throwing.
Imports System
Imports System.Threading
Imports System.Management
Imports System.IO
Imports Microsoft.VisualBasic
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Security
Imports System.Runtime.InteropServices
Imports System.Timers



Public Class Flashtest_schreibenlesen


    Dim byteArray() As Byte
    ''' <summary>
    ''' Total number of bytes a write test produces; it is a Double and is divided by dateigröße or
    ''' sektorgröße to get whole blocks plus a remainder.
    ''' </summary>
    Public menge As Double
    Public ziel As String
    Public quelle As String
    ''' <summary>
    ''' Working buffer shared by all tests. ReDim byte1(n) gives n + 1 elements, and the read tests
    ''' shrink it back to two elements when they finish.
    ''' </summary>
    Dim byte1() As Byte
    ''' <summary>
    ''' Size of one block: the chunk size in schreiben and the size of each numbered file in
    ''' speichertest_schreiben. speichertest_lesen rejects any file larger than this.
    ''' </summary>
    Public dateigröße As Long
    Public blockgröße As Long
    Public copyflag As Boolean
    ''' <summary>
    ''' Size of each full write in Daten_Schreiben.
    ''' </summary>
    Public sektorgröße As Long
    ''' <summary>
    ''' Number of numbered files speichertest_lesen checks; speichertest_lesen_stresstest overwrites
    ''' it with the count of check files it finds.
    ''' </summary>
    Public Blockmenge As Long
    ''' <summary>
    ''' Class-level loop counters: i is the byte index in both read tests, and ss is the chunk
    ''' counter in schreiben and Daten_Schreiben.
    ''' </summary>
    Dim i As Long
    Dim ss As Long
    ''' <summary>
    ''' State of the last Win32 call. CF_x is the BOOL result, which is nonzero on success, and
    ''' CFresponse receives the number of bytes transferred.
    ''' </summary>
    Dim FileHandle As IntPtr
    Dim CFresponse As Integer = 0
    Dim CF_x As Integer
    ''' <summary>
    ''' Win32 CreateFile values. speichertest_lesen_stresstest uses them by name; the other calls
    ''' pass literals with the same meaning (&amp;H40000000 is GENERIC_WRITE, 2 is FILE_SHARE_WRITE,
    ''' 1 is CREATE_NEW, 4 is OPEN_ALWAYS, 536870912 is FILE_FLAG_NO_BUFFERING).
    ''' </summary>
    Const FILE_SHARE_READ As Integer = &H1
    Const FILE_SHARE_WRITE As Integer = &H2
    Const CREATE_ALWAYS As Integer = &H2
    Const CREATE_NEW As Integer = &H1
    Const OPEN_ALWAYS As Integer = &H4
    Const OPEN_EXISTING As Integer = &H3
    Const TRUNCATE_EXISTING As Integer = &H5
    Const FILE_ATTRIBUTE_ARCHIVE As Integer = &H20
    Const FILE_ATTRIBUTE_HIDDEN As Integer = &H2
    Const FILE_ATTRIBUTE_NORMAL As Integer = &H80
    Const FILE_ATTRIBUTE_READONLY As Integer = &H1
    Const FILE_ATTRIBUTE_SYSTEM As Integer = &H4
    Const FILE_FLAG_DELETE_ON_CLOSE As Integer = &H4000000
    Const FILE_FLAG_NO_BUFFERING As Integer = &H20000000
    Const FILE_FLAG_OVERLAPPED As Integer = &H40000000
    Const FILE_FLAG_POSIX_SEMANTICS As Integer = &H1000000
    Const FILE_FLAG_RANDOM_ACCESS As Integer = &H10000000
    Const FILE_FLAG_SEQUENTIAL_SCAN As Integer = &H8000000
    Const FILE_FLAG_WRITE_THROUGH As Integer = &H80000000

    Public Enum FILE_ACCESS_RIGHTS As Integer
        GENERIC_READ = &H80000000
        GENERIC_WRITE = &H40000000
    End Enum

    Private Structure SECURITY_ATTRIBUTES
        Dim nLength As Integer
        Dim lpSecurityDescriptor As IntPtr
        Dim bInheritHandle As Boolean
    End Structure

    Public Enum FILE_FLAGS As Integer
        WriteThrough = &H80000000
        Overlapped = &H40000000
        NoBuffering = &H20000000
        RandomAccess = &H10000000
        SequentialScan = &H8000000
        DeleteOnClose = &H4000000
        BackupSemantics = &H2000000
        PosixSemantics = &H1000000
        OpenReparsePoint = &H200000
        OpenNoRecall = &H100000
    End Enum
    ''' <summary>
    ''' Event arguments travel as strings. The startzeit slot carries a start time, an elapsed time
    ''' or a throughput, depending on the caller. In refresh_status the last argument carries an
    ''' error count or a block index.
    ''' </summary>
    Public Event refresh_schreiben(ByVal obj As Object, ByVal min As String, ByVal max As String, ByVal status As String, ByVal startzeit As String)
    Public Event refresh_lesen(ByVal obj As Object, ByVal min As String, ByVal max As String, ByVal status As String, ByVal startzeit As String, ByVal fehler As Long)
    Public Event refresh_status(ByVal obj As Object, ByVal status As String, ByVal flag As Integer, ByVal fehleranzahl As Long)
    ''' <summary>
    ''' speichertest_schreiben raises this with the block count, the current block index and that
    ''' block's throughput, passed as üzeit.
    ''' </summary>
    Public Event fortschritt(ByVal obj As Object, ByVal max As Long, ByVal value As Long, ByVal üzeit As Double)
    Public Event fortschritt_prüfen(ByVal obj As Object, ByVal max As Long, ByVal value As Long, ByVal result As Integer)


    ''' <summary>
    ''' Bound to the ANSI entry point, so the path is marshalled as an ANSI string; the returned
    ''' handle must be released with CloseHandle.
    ''' </summary>
    Declare Function CreateFile Lib "kernel32.dll" Alias "CreateFileA" (ByVal lpFileName As String, ByVal dwDesiredAccess As Integer, ByVal dwShareMode As Integer, _
    ByVal lpSecurityAttributes As Integer, ByVal dwCreationDisposition As Integer, ByVal dwFlagsAndAttributes As Integer, ByVal hTemplateFile As Integer) As IntPtr

    ''' <summary>
    ''' Returns nonzero on success and puts the byte count in lpNumberOfBytesWritten. The tests pass
    ''' the whole array and a byte count of UBound.
    ''' </summary>
    Declare Function WriteFile Lib "kernel32" (ByVal hFile As IntPtr, ByVal lpBuffer() As Byte, _
    ByVal nNumberOfBytesToWrite As Integer, ByRef lpNumberOfBytesWritten As Integer, _
    ByVal lpOverlapped As IntPtr) As Integer

    Declare Function CloseHandle Lib "kernel32.dll" ( _
        ByVal hObject As IntPtr) _
        As Long

    Declare Function SetFilePointer Lib "kernel32.dll" ( _
    ByVal hfile As IntPtr, ByVal lDistanceToMove As Integer, _
    ByVal lpDistanceToMoveHigh As Integer, ByVal dwMoveMethod As Long) As Integer

    ''' <summary>
    ''' Opens ziel and reads it into byte1 with one FileStream.Read, capped at 500 MB, then reports.
    ''' The bytes are not compared with anything. Errors jump to lesenError, which raises
    ''' refresh_status with code 5.
    ''' </summary>
    Public Sub lesen()
        Dim x1 As Fileinfo
        Dim x As System.IO.DirectoryInfo
        Dim zstream As FileStream
        Dim lendata As Long
        Dim laenge As Long
        Dim a As New Random()
        Dim lese As String
        Dim gelesen As Long
        On Error GoTo lesenError

        ' A missing file is reported as status 5 and the Sub returns without an error.
        If System.IO.File.Exists(Me.ziel) = False Then
            RaiseEvent refresh_status(Me, "Fehler: Testdatei konnte nicht gefunden werden", 5, 0)
            Exit Sub
        End If

        x1 = New System.IO.FileInfo(ziel)
        zstream = x1.OpenRead
        lendata = FileLen(ziel)
        ' The start time is kept as a String and passed on as startzeit of refresh_lesen.
        lese = timer()
        ' 524288000 is 500 × 1024 × 1024. For a 600 MB file only the first 500 MB are read, while
        ' the message still reports the full lendata.
        If lendata > 524288000 Then
            ReDim byte1(524288000)
            laenge = 524288000
            RaiseEvent refresh_status(Me, "Lese Daten (verkürzt auf 500MB)", 1, 0)

            gelesen = zstream.Read(byte1, 0, laenge)
            RaiseEvent refresh_lesen(Me, Me.menge, Me.menge, "Lesetest abgeschlossen : " & lendata & " gelesen", lese, 0)
        Else
            ReDim byte1(CInt(lendata))
            laenge = lendata
            RaiseEvent refresh_status(Me, "Lese Daten", 1, 0)
            gelesen = zstream.Read(byte1, 0, laenge)
            RaiseEvent refresh_lesen(Me, Me.menge, Me.menge, "Lesetest abgeschlossen : " & lendata & " gelesen", lese, 0)
        End If
        zstream.Close()
        ' Releases the large read buffer by shrinking it to two elements.
        ReDim byte1(1)

        RaiseEvent refresh_status(Me, "Test erfolgreich abgeschlossen ", 9, 0)
        Exit Sub
lesenError:
        RaiseEvent refresh_status(Me, "Fehler : " & Err.Description, 5, 0)
    End Sub

    ''' <summary>
    ''' Appends random bytes to ziel in chunks of dateigröße. For example, with menge = 2500 and
    ''' dateigröße = 1000, w = 2.5, so two chunks of 1000 bytes are written, then a 501-element
    ''' array of which 500 bytes are written. That makes 2500 in total.
    ''' </summary>
    Public Sub schreiben()
        Dim zstream As FileStream
        Dim verzeichnis As System.IO.DirectoryInfo
        Dim a As New Random()
        Dim s As Long
        Dim q As String
        Dim laenge As Long
        Dim i As Long
        Dim w As Double
        On Error GoTo siError:

        ' FileMode.Append creates the file if it is absent, so repeated calls keep adding to the
        ' same file.
        zstream = New FileStream(Me.ziel, FileMode.Append)

        q = timer()
        If Me.menge <= Me.dateigröße Then
            ReDim byte1(CInt(Me.menge))
            ' The random chunk is generated once and written repeatedly, so every full chunk has
            ' the same content.
            a.NextBytes(byte1)
            RaiseEvent refresh_status(Me, "Schreibe Daten", 1, 0)

            zstream.Write(byte1, 0, UBound(byte1))
        Else
            w = Me.menge / Me.dateigröße
            ReDim byte1(CInt(Me.dateigröße))
            a.NextBytes(byte1)
            For ss = 1 To Fix(w)
                RaiseEvent refresh_status(Me, "Schreibe Daten  " & Me.ss & "/" & w, 1, 0)
                zstream.Write(byte1, 0, UBound(byte1))
            Next
            If Me.menge > Fix(w) * Me.dateigröße Then
                ReDim byte1(CInt(Me.menge - Fix(w) * Me.dateigröße))
                a.NextBytes(byte1)
                RaiseEvent refresh_status(Me, "Schreibe Daten  Restmenge", 1, 0)

                zstream.Write(byte1, 0, UBound(byte1))
            End If

        End If

        zstream.Close()
        RaiseEvent refresh_schreiben(Me, Me.menge, Me.menge, "Schreibtest abgeschlossen ", q)
        RaiseEvent refresh_status(Me, "Schreiben beendet", 8, 0)
        Exit Sub
siError:
        RaiseEvent refresh_status(Me, "Fehler : " & Err.Description, 5, 0)

    End Sub

    ''' <summary>
    ''' Compares two files byte by byte with ReadByte. Equal path strings count as equal without
    ''' opening anything. FileMode.Open throws if either file is absent, and nothing here catches
    ''' it.
    ''' </summary>
    Private Function FileCompare(ByVal file1 As String, ByVal file2 As String) As Boolean

        Dim fs1 As FileStream
        Dim fs2 As FileStream
        Dim file1byte As Integer
        Dim file2byte As Integer

        If file1 = file2 Then
            Return True
        End If

        ' Open the two files.
        fs1 = New FileStream(file1, FileMode.Open)
        fs2 = New FileStream(file2, FileMode.Open)

        ' Check the file sizes. If they are not the same, the files 
        ' are not the same.
        If fs1.Length <> fs2.Length Then
            ' Close the file
            fs1.Close()
            fs2.Close()

            ' Return false to indicate files are different
            Return False
        End If

        ' Read and compare a byte from each file until either a
        ' non-matching set of bytes is found or until the end of
        ' file1 is reached.
        Do
            ' Read one byte from each file.
            file1byte = fs1.ReadByte()
            file2byte = fs2.ReadByte()
        Loop While ((file1byte = file2byte) And (file1byte <> -1))

        ' Close the files.
        fs1.Close()
        fs2.Close()

        ' Return the success of the comparison. "file1byte" is 
        ' equal to "file2byte" at this point only if the files are 
        ' the same.
        Return ((file1byte - file2byte) = 0)
    End Function


    ''' <summary>
    ''' Writes menge bytes as the numbered files ziel.001 onward, each holding dateigröße bytes of
    ''' testbyte, with the remainder in one last file. It uses CreateFile with CREATE_NEW and no
    ''' buffering, retries failed writes and raises fortschritt with per-block throughput. When a
    ''' main block fails it resumes at the next block. At the end it flushes the whole volume.
    ''' </summary>
    Public Sub speichertest_schreiben()
        Dim i1 As Long
        Dim str1_ As String
        Dim str2_ As String
        Dim zufall As Random
        Dim zufall2 As Random
        Dim x As Long
        Dim x2 As Long
        Dim t2 As Long

        Dim looptemp As Long
        ' Retry limit used by all three write loops below.
        Dim stop_ As Long = 2
        Dim x3 As Long

        Dim result As Boolean
        Dim prozent As Long

        Dim u_block_lesen As Long 'übertragung einer Datei
        Dim zuzeit_start As Long


        Dim i As Long
        Dim summeblock As Long = 0
        Dim laufzeit_block As Long = 0
        Dim aktuellerblock As Long = 0
        Dim q1 As Long = 0
        Dim startblock As Long
        Dim w As Double
        zufall2 = New Random()
        zufall = New Random(System.Environment.TickCount)

        On Error GoTo searchError1
        x3 = 0
        ' Single-file case: the whole amount goes to ziel.001, because w is 1.
        If Me.menge <= Me.dateigröße Then
            str1_ = "firstblock"
            ' x is a Long, so the quotient is rounded to nearest before Fix rather than truncated.
            ' menge = 1300 gives 2.54, stored as 3, so x = 1536; menge = 1200 gives 2.34, stored
            ' as 2, so x = 1024.
            x = Me.menge / 512
            x = Fix(x) * 512
            ReDim byte1(CInt(x))

            ' Fills all x + 1 elements. CByte requires testbyte to lie between 0 and 255, which
            ' Daten_Schreiben ensures when it sets it.
            For i = 0 To x
                byte1(i) = CByte(testbyte)
            Next

            RaiseEvent refresh_status(Me, "Write data first block", 1, 0)

            summeblock = timer()
            w = 1
            Do
                ''''''CreateFile
                FileHandle = CreateFile(Me.ziel & "." & Format(w, "000"), &H40000000, 2, IntPtr.Zero, 1, 536870912, IntPtr.Zero)

                ' Writes UBound(byte1) bytes, the requested size rounded down to whole 512-byte
                ' sectors (the file is opened without buffering), because ReDim byte1(n) gives
                ' n + 1 elements. For menge = 1300 the array holds 1025 elements and 1024 bytes
                ' are written.
                CF_x = WriteFile(FileHandle, byte1, UBound(byte1), CFresponse, IntPtr.Zero)
                CloseHandle(FileHandle)
                ' Retries while WriteFile returns 0 and x3 is at most stop_ (2). A block therefore
                ' gets at most four attempts (x3 = 0, 1, 2, 3) before the loop gives up and
                ' raises a device I/O error below.
                If ((CF_x = 0) And (x3 <= stop_)) Then
                Else
                    Exit Do
                End If

                x3 += 1
            Loop '''''''''''''''CreateFile

            ' Busy-waits until timer() moves past the start mark, so the divisor on the throughput
            ' line below cannot be zero.
            While timer() = summeblock
            End While
            ' Error 57 sends control to searchError1 with str1_ = "firstblock".
            If CF_x = 0 Then Err.Raise(57)
            aktuellerblock = CLng(Me.menge / (timer() - summeblock))
            RaiseEvent fortschritt(Me, 1, 1, aktuellerblock)

        Else

            str1_ = "mainblock"
            ' Example: menge = 2500 and dateigröße = 1000 give w = 2.5. Blocks 1 and 2 become
            ' ziel.001 and ziel.002, and the remainder goes to the last-block branch.
            w = Me.menge / Me.dateigröße
            ' dateigröße + 1 elements, of which UBound (dateigröße bytes) are written per file.
            ReDim byte1(CInt(Me.dateigröße))

            For i = 0 To Me.dateigröße
                byte1(i) = CByte(testbyte)
            Next

            summeblock = timer()
            startblock = 1
' The error handler sets startblock and jumps back here, so a failed block is skipped and the loop
' continues with the next one.
LoopLabelMain:
            For i1 = startblock To Fix(w)
                ' The retry counter is reset for each block, so every block gets its own four
                ' attempts.
                x3 = 0
                RaiseEvent refresh_status(Me, "Write data " & i1 & "\" & Fix(w), 1, 0)
                RaiseEvent fortschritt(Me, CLng(w), i1, aktuellerblock)
                laufzeit_block = timer()
                Do
                    ''''''CreateFile
                    FileHandle = CreateFile(Me.ziel & "." & Format(i1, "000"), &H40000000, 2, IntPtr.Zero, 1, 536870912, IntPtr.Zero)

                    CF_x = WriteFile(FileHandle, byte1, UBound(byte1), CFresponse, IntPtr.Zero)
                    CloseHandle(FileHandle)

                    If ((CF_x = 0) And (x3 <= stop_)) Then
                    Else
                        Exit Do
                    End If

                    x3 += 1
                Loop '''''''''''''''CreateFile
                If timer() = laufzeit_block Then
                    While timer() = laufzeit_block

                    End While
                End If
                If CF_x = 0 Then Err.Raise(57)
                aktuellerblock = CLng(Me.dateigröße / (timer() - laufzeit_block))
                RaiseEvent fortschritt(Me, CLng(w), i1, aktuellerblock)
                ' copystop = 1 ends the test inside the block loop without summary events; the
                ' value -1 is only checked after the loop.
                If copystop = 1 Then Exit Sub
            Next
            If copystop = -1 Then Exit Sub

            If Me.menge > Fix(w) * Me.dateigröße Then
                x3 = 0
                str1_ = "lastblock"
                RaiseEvent fortschritt(Me, 1, 1, aktuellerblock)
                q1 = timer()
                ' The remainder is rounded to whole sectors by the same Long rounding. A 500-byte
                ' remainder gives 0.98, stored as 1, so 512 bytes are written.
                x = (Me.menge - Fix(w) * Me.dateigröße) / 512
                x = Fix(x) * 512
                ReDim byte1(CInt(x))

                For i = 0 To x
                    byte1(i) = CByte(testbyte)
                Next
                RaiseEvent refresh_status(Me, "Write last block", 1, 0)

                ' q1 becomes the time spent filling the last-block buffer; it is later subtracted
                ' from summeblock.
                q1 = timer() - q1
                laufzeit_block = timer()
                Do
                    ''''''CreateFile
                    FileHandle = CreateFile(Me.ziel & "." & Format(i1, "000"), &H40000000, 2, IntPtr.Zero, 1, 536870912, IntPtr.Zero)
                    CF_x = WriteFile(FileHandle, byte1, UBound(byte1), CFresponse, IntPtr.Zero)
                    CloseHandle(FileHandle)

                    If ((CF_x = 0) And (x3 <= stop_)) Then
                    Else
                        Exit Do
                    End If

                    x3 += 1
                Loop '''''''''''''''CreateFile
                ' w now counts all files including the last, so fortschritt can report it as both
                ' maximum and value.
                w = Fix(w) + 1

                If timer() = laufzeit_block Then
                    While timer() = laufzeit_block

                    End While
                End If
                If CF_x = 0 Then Err.Raise(57)
                ' Throughput of the last file: the remainder bytes (menge minus the full blocks)
                ' divided by its elapsed time.
                aktuellerblock = CLng((Me.menge - (Fix(w) - 1) * Me.dateigröße) / (timer() - laufzeit_block))
                RaiseEvent fortschritt(Me, CLng(w), CLng(w), aktuellerblock)
            End If


        End If

        ' summeblock still holds the start time of the whole pass, shifted by q1, and is handed to
        ' refresh_schreiben as startzeit.
        summeblock = summeblock - q1

        zuzeit_start = timer()
        ' The empty loop spins only while the elapsed value exceeds 5000 or is negative; right
        ' after the assignment it is near zero, so execution normally continues at once.
        Do While timer() - zuzeit_start > 5000 Or timer() - zuzeit_start < 0

        Loop
        RaiseEvent refresh_schreiben(Me, Me.menge, Me.menge, "writing end ", summeblock)
        RaiseEvent refresh_status(Me, "writing end", 18, w)

        'flusfilebuffer
        str2_ = "\\.\" & Left(ziel, 2)
        FileHandle = CreateFile(str2_, &H40000000, 2, IntPtr.Zero, 4, 536870912, IntPtr.Zero)
        result = FlushFileBuffers(FileHandle)
        CloseHandle(FileHandle)
        '''''''''''''''''''''''''''''''''''Errorbehandlung''''''''''''''''''''''''''''''''''''''''''''
        Exit Sub
' Recovery depends on the phase stored in str1_. For first and last blocks it reports and ends.
' For a main block it reports and, unless that was the final full block, resumes with the next
' one. If the error occurs before str1_ is set, no branch matches and the Sub exits silently.
searchError1:

        If str1_ = "firstblock" Then
            aktuellerblock = CLng(Me.menge / (timer() - summeblock))
            RaiseEvent fortschritt(Me, 1, 1, aktuellerblock)
            RaiseEvent refresh_status(Me, "writing error " & Err.Description, 20, 1)
        End If
        If str1_ = "lastblock" Then
            aktuellerblock = CLng(Me.menge - Fix(w) * Me.dateigröße / (timer() - laufzeit_block))
            RaiseEvent fortschritt(Me, w, w, aktuellerblock)
            RaiseEvent refresh_status(Me, "writing error " & Err.Description, 20, w)
        End If
        If str1_ = "mainblock" Then

            aktuellerblock = CLng(Me.dateigröße / (timer() - laufzeit_block))
            RaiseEvent fortschritt(Me, w, i1, aktuellerblock)
            RaiseEvent refresh_status(Me, "writing error " & Err.Description, 20, i1)
            If i1 < Fix(w) Then
                startblock = i1 + 1
                ' Resume clears the error and re-enters the For loop, starting at startblock.
                Resume LoopLabelMain
            End If
        End If
        Exit Sub

    End Sub


    ''' <summary>
    ''' Reads ziel.001 through ziel.NNN up to Blockmenge, each with one Read, times each read and
    ''' compares every byte with testbyte. Missing files and mismatched bytes are both added to c,
    ''' and c decides the final OK or error report.
    ''' </summary>
    Public Sub speichertest_lesen()
        Dim c As Long = 0
        Dim zufall As Random
        Dim verzeichnis As System.IO.DirectoryInfo
        Dim zstream As FileStream
        Dim x1 As System.IO.FileInfo
        Dim lendata As Long
        Dim summeblock As Long = 0
        Dim gelesen As Long
        Dim x As Long
        Dim laenge As Long
        Dim y As Long
        Dim result As Integer
        Dim t2 As Long
        Dim t3 As Integer
        Dim str_file As String
        Dim str2_ As String
        Dim x2 As Long
        Dim z As Long
        Dim lesen As Long
        Dim lese As String
        Dim lesefehler As Long = 0
        Dim c1 As Long = 0
        Dim l2 As Long
        Dim laufzeit_lesen As Long = 0
        Dim u_block_lesen As Double 'übertragung einer Datei
        Dim x3 As Double 'durchlaufzahl
        Dim geschwindikeit As Double = 0
        zufall = New Random()

        verzeichnis = New System.IO.DirectoryInfo(anylycer_drive)
        c = 0

        result = 0
        On Error GoTo searchError

        z = 0
        l2 = 0
        lese = timer()
        c = 0
        '''''''''''''''''''''''''''''''''''''''''''''''''read data 1 byte exact gleich ?''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        If isdriveready(Me.ziel, False) = False Then
            RaiseEvent refresh_status(Me, "Fehler : Der Stick konnte nach der Deaktivierung nicht automatisch angemeldet werden!", 5, 0)
        End If


        For x3 = 1 To Blockmenge

            'esistdasverzeichniss & Filecompare
            result = 0
            ' Each missing file adds exactly one to the error count c.
            If System.IO.File.Exists(Me.ziel & "." & Format(x3, "000")) = False Then
                c += 1
            Else
                x1 = New System.IO.FileInfo(Me.ziel & "." & Format(x3, "000"))
                zstream = x1.OpenRead
                lendata = FileLen(Me.ziel & "." & Format(x3, "000"))
                If copystop = 1 Then Exit Sub
                ' A file larger than dateigröße stops the whole test after a single refresh_lesen,
                ' with no summary.
                If lendata > dateigröße Then
                    ReDim byte1(CInt(lendata))
                    lesen = dateigröße
                    RaiseEvent refresh_lesen(Me, Blockmenge, x3, "Datei zu groß : " & lendata & " gelesen", lese, 0)
                    Exit Sub
                Else
                    ReDim byte1(CInt(lendata))
                    lesen = lendata
                End If

                RaiseEvent refresh_status(Me, "Read data : " & Format(x3, "000"), 1, 0)

                summeblock = timer()
                gelesen = zstream.Read(byte1, 0, lesen)

                zstream.Flush()
                zstream.Close()
                ' laufzeit_lesen holds the time stamped after the previous file (0 before the
                ' first). The wait only spins while timer() still equals it.
                If timer() = laufzeit_lesen Then
                    While timer() = laufzeit_lesen

                    End While
                End If
                summeblock = timer() - summeblock
                ' A read that finishes within one timer tick is counted as 1 to avoid dividing by
                ' zero.
                If summeblock = 0 Then
                    summeblock = 1
                End If
                If x3 < Blockmenge Then
                    ' Throughput is bytes / elapsed / 1024. For example, 1048576 bytes in 2 units
                    ' gives 512. The last file reports 0.
                    u_block_lesen = CLng(lendata) / CLng(summeblock) / 1024
                Else
                    u_block_lesen = 0
                End If
                laufzeit_lesen = timer()
                result = 0
                ' Every differing byte adds one to c, so a single damaged file can add thousands.
                ' result only flags the file as good (0) or bad (1) in refresh_lesen.
                For i = 0 To CLng(lendata - 1)
                    t3 = 0
                    If copystop = 1 Then Exit Sub
                    If byte1(i) <> testbyte Then
                        c = c + 1
                        t3 = 1
                        result = 1
                    End If
                Next i
                If result = 1 Then
                    RaiseEvent refresh_lesen(Me, Blockmenge, x3, "verify data", u_block_lesen, 1)
                Else
                    RaiseEvent refresh_lesen(Me, Blockmenge, x3, "verify data", u_block_lesen, 0)
                End If
            End If
        Next
        ReDim byte1(1)

        If c = 0 Then
            ' After the For loop x3 is Blockmenge + 1, so it is set back before the summary event.
            x3 = Blockmenge
            RaiseEvent refresh_lesen(Me, Blockmenge, x3, "Memory Test OK ", u_block_lesen, 0)
            RaiseEvent refresh_status(Me, "Memory Test OK ", 19, 0)
        Else
            RaiseEvent refresh_lesen(Me, Blockmenge, x3, "Memory error ", u_block_lesen, c)
            RaiseEvent refresh_status(Me, "Memory error ", 19, c)
        End If

        Exit Sub
searchError:
        ' Reports the errors counted up to the failure, together with the index of the file being
        ' read.
        RaiseEvent refresh_lesen(Me, Blockmenge, x3, "Memory error ", u_block_lesen, c)
        RaiseEvent refresh_status(Me, "Fehler : " & Err.Description, 5, 0)


    End Sub


    ''' <summary>
    ''' Picks a new testbyte and writes menge bytes of it to ziel.000, which FileMode.Create
    ''' overwrites. With menge = 2500 and sektorgröße = 1000, there are two full writes of 1000
    ''' bytes, then a 501-element remainder array of which 500 bytes are written.
    ''' </summary>
    Public Sub Daten_Schreiben()
        Dim str_ As String
        Dim i As Long
        Dim zufall As Random
        Dim zstream As FileStream
        Dim x As Double
        Dim x2 As Long
        Dim verzeichnis As System.IO.DirectoryInfo
        Dim startzeit As Long = 0
        Dim zufall2 As Random
        zufall2 = New Random()
        zufall = New Random(System.Environment.TickCount)

        On Error GoTo siError:
        ' Random.Next excludes its upper bound, so testbyte lies between 100 and 254. The
        ' verifying read tests compare against this value, so it must not change between writing
        ' and reading.
        testbyte = zufall.Next(100, 255)
        ReDim byte1(CInt(Me.sektorgröße))


        For i = 0 To Me.sektorgröße
            byte1(i) = CByte(testbyte)
        Next
        RaiseEvent refresh_status(Me, "Schreibe Daten", 1, 0)


        x = Me.menge / Me.sektorgröße

        zstream = New FileStream(Me.ziel & ".000", FileMode.Create)
        startzeit = timer()
        For ss = 1 To Fix(x)

            ' Writes exactly sektorgröße bytes, leaving out the array's extra last element.
            zstream.Write(byte1, 0, CInt(Me.sektorgröße))

        Next
        ' The elapsed time covers only the full chunks, not the remainder, and is reported as
        ' startzeit.
        startzeit = timer() - startzeit


        If Me.menge > Fix(x) * Me.sektorgröße Then
            ReDim byte1(CInt(Me.menge - Fix(x) * Me.sektorgröße))
            For i = 0 To CLng(Me.menge - Fix(x) * Me.sektorgröße)
                byte1(i) = CByte(testbyte)
            Next
            RaiseEvent refresh_status(Me, "Schreibe Daten  Restmenge", 1, 0)

            zstream.Write(byte1, 0, UBound(byte1))
        End If

        zstream.Close()
        RaiseEvent refresh_lesen(Me, Me.menge, Me.menge, "Datenaufspielung beendet ", startzeit, 0)
        RaiseEvent refresh_status(Me, "Schreiben beendet ", 19, 0)


        Exit Sub
siError:
        ' On failure it raises refresh_schreiben instead of refresh_lesen, followed by status 19
        ' with the error text.
        RaiseEvent refresh_schreiben(Me, Me.menge, Me.menge, "Schreibtest abgeschlossen ", startzeit)
        RaiseEvent refresh_status(Me, "Schreiben mit Fehler beendet : " & Err.Description, 19, 0)

    End Sub

    ''' <summary>
    ''' Formats the drive given by the first two characters of laufwerk_ by running format.com and
    ''' blocks until it exits. For "E:\" with FAT32, quick format and cluster "standard", the
    ''' arguments are "E: /FS:FAT32 /Q /V:  /Y". The /Y switch suppresses format's confirmation
    ''' prompt.
    ''' </summary>
    Public Sub Formatieren(ByVal laufwerk_ As String)


        Dim start As ProcessStartInfo
        Dim a As System.Diagnostics.Process
        Dim x As String
        On Error GoTo formaterror

        x = ""
        x = Left(laufwerk_, 2)
        x = x & " /FS:" & DriveFormat_system
        If DriveFormat_Quick = True Then
            x = x & " /Q"
        End If
        If DriveFormat_Cluster <> "standard" Then
            x = x & " /A:" & DriveFormat_Cluster
        End If
        If Volumename_flag = "0" Then
            x = x & " /V: "
        Else
            x = x & " /V: "
        End If

        x = x & " /Y"

        start = New ProcessStartInfo("format.com", x)


        ' CreateNoWindow takes effect only when UseShellExecute is False, so both are set together
        ' to hide the console.
        If formatfenster = False Then
            start.UseShellExecute = False
            start.CreateNoWindow = True
        End If

        a = New System.Diagnostics.Process()
        a.StartInfo = start
        a.Start()
        a.WaitForExit()
        Exit Sub
formaterror:
        ' Failures are shown in a message box rather than raised as events.
        MsgBox("Format error : " & Err.Description)

    End Sub

    ''' <summary>
    ''' Counts the check.* files in the root of anylycer_drive and reads check.001 up to that count
    ''' through CreateFile and ReadFile. It compares every byte with testbyte, adding missing files
    ''' and mismatched bytes to lesefehler, and raises per-file and summary events. If the file
    ''' numbers have gaps, the missing names count as errors.
    ''' </summary>
    Public Sub speichertest_lesen_stresstest()
        Dim c As Long = 0
        Dim zufall As Random
        Dim x As Long
        Dim laenge As Long
        Dim y As Long
        Dim result As Integer
        Dim t2 As Long
        Dim t3 As Integer
        Dim str_file As String
        Dim str2_ As String
        Dim x2 As Long
        Dim z As Long
        Dim lesen As Long
        Dim lese As String
        Dim lesefehler As Long = 0
        Dim c1 As Long = 0
        Dim l2 As Long
        Dim lendata As Long
        Dim summeblock As Long = 0
        Dim laufzeit_lesen As Long = 0
        Dim u_block_lesen As Double = 0 'übertragung einer Datei
        Dim x3 As Double 'durchlaufzahl
        Dim geschwindikeit As Double = 0

        zufall = New Random()

        lesefehler = 0
        On Error GoTo searchErrorstresstest


        z = 0
        l2 = 0
        lesefehler = 0
        ' Blockmenge becomes the count of the check files in the drive's root.
        Blockmenge = My.Computer.FileSystem.GetFiles(anylycer_drive, FileIO.SearchOption.SearchTopLevelOnly, New String() {"check.*"}).Count

        lese = timer()
        For x3 = 1 To Blockmenge
            If System.IO.File.Exists(anylycer_drive & "check" & "." & Format(x3, "000")) = False Then
                lesefehler = lesefehler + 1
                RaiseEvent refresh_status(Me, "File not found : " & Me.ziel & "." & Format(x3, "000"), 5, 0)
            Else
                lendata = FileLen(anylycer_drive & "check" & "." & Format(x3, "000"))

                ReDim byte1(CInt(lendata))
                lesen = lendata

                RaiseEvent refresh_status(Me, "Read data : " & Format(x3, "000") & "\" & Blockmenge, 1, 0)

                ' Opens the file for read and write with shared read and write access and
                ' OPEN_EXISTING; a handle is requested even for a read.
                FileHandle = CreateFile(anylycer_drive & "check" & "." & Format(x3, "000"), FILE_ACCESS_RIGHTS.GENERIC_WRITE Or FILE_ACCESS_RIGHTS.GENERIC_READ, FILE_SHARE_READ Or FILE_SHARE_WRITE, IntPtr.Zero, OPEN_EXISTING, 0, IntPtr.Zero)
                summeblock = timer()
                ' Requests UBound(byte1) bytes, which equals lendata because the array was
                ' dimensioned as lendata.
                CF_x = ReadFile(FileHandle, byte1, UBound(byte1), CFresponse, IntPtr.Zero)
                summeblock = timer() - summeblock
                ' Same kilobytes-per-timer-unit formula as speichertest_lesen, but without the
                ' substitution of 1 for a zero elapsed time.
                u_block_lesen = CLng(lendata) / CLng(summeblock) / 1024
                RaiseEvent refresh_lesen(Me, Blockmenge, x3, "verify data", u_block_lesen, lesefehler)

                laufzeit_lesen = timer()

                For i = 0 To CLng(lendata - 1)
                    t3 = 0
                    If byte1(i) <> testbyte Then
                        lesefehler = lesefehler + 1
                        t3 = 1
                    End If
                Next i
                CloseHandle(FileHandle)
                RaiseEvent refresh_lesen(Me, Blockmenge, x3, "verify data", u_block_lesen, lesefehler)

            End If

            ' copystop = -1 stops the test after the current file, without a summary.
            If copystop = -1 Then Exit Sub
        Next
        ReDim byte1(1)
        ' The Double For counter ends one past Blockmenge, so it is clamped before the summary.
        If x3 > Blockmenge Then
            x3 = Blockmenge
        End If
        If lesefehler = 0 Then
            RaiseEvent refresh_lesen(Me, Blockmenge, x3, "Memory Test OK ", u_block_lesen, 0)
            RaiseEvent refresh_status(Me, "Memory Test OK ", 19, 0)
        Else
            RaiseEvent refresh_lesen(Me, Blockmenge, x3, "Memory error ", u_block_lesen, lesefehler)
            RaiseEvent refresh_status(Me, "Memory error ", 19, lesefehler)
        End If
        Exit Sub
searchErrorstresstest:
        RaiseEvent refresh_status(Me, "Fehler : " & Err.Description, 5, 0)

    End Sub


End Class
