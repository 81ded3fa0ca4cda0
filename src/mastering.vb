''' <summary>
''' Reads a stick for mode "image_v" into the master's image file (master_erfassen):
''' only the used part, the volume from sector 0 less the free bytes (frei), with no header.
''' Set: quelle (drive, e.g. "E:\"), ziel (image file), frei (free bytes); then start lesen()
''' on a thread. Reports mastering_read_response(Me, ok) once.
''' </summary>
Public Class mastering_read
    Public Event mastering_read_response(ByVal obj As Object, ByVal result As Boolean)

    Private Const GENERIC_READ As Integer = &H80000000
    Private Const FILE_SHARE_READ As Integer = &H1
    Private Const FILE_SHARE_WRITE As Integer = &H2
    Private Const OPEN_EXISTING As Integer = 3

    Public quelle As String
    Public ziel As String
    Public frei As Long
    ''' <summary>
    ''' Bytes to read, set as soon as the geometry is known; fertig is set before the report.
    ''' </summary>
    Public bytes_max As Long
    Public fertig As Boolean

    Public Sub lesen()
        Dim Handle_Quelle As Integer = -1
        Dim BytesRead As Integer
        Dim gelesen As Long = 0
        Dim zylinder, spuren, sektoren, bytes As Long
        Dim BUFFER(1048575) As Byte

        On Error GoTo fehler

        ' Open the volume raw: "E:\" becomes "\\.\E:".
        Handle_Quelle = CreateFile("\\.\" & Left(quelle, 2), GENERIC_READ, FILE_SHARE_READ Or FILE_SHARE_WRITE, IntPtr.Zero, OPEN_EXISTING, 0, IntPtr.Zero)
        If Handle_Quelle = -1 Then GoTo fehler

        Dim geometrie As New RAWmode_Port1
        geometrie.Get_Disk_Geometry(Handle_Quelle, zylinder, spuren, sektoren, bytes)
        bytes_max = zylinder * spuren * sektoren * bytes - frei

        Using fs As New IO.FileStream(ziel, IO.FileMode.Create)
            Do While gelesen < bytes_max
                ' A read of 0 bytes means: end of the volume.
                ReadFile(Handle_Quelle, BUFFER, Math.Min(BUFFER.Length, bytes_max - gelesen), BytesRead, IntPtr.Zero)
                If BytesRead <= 0 Then Exit Do
                fs.Write(BUFFER, 0, BytesRead)
                gelesen = gelesen + BytesRead
            Loop
        End Using
        CloseHandle(Handle_Quelle)
        fertig = True
        RaiseEvent mastering_read_response(Me, True)
        Exit Sub

fehler:
        CloseHandle(Handle_Quelle)
        fertig = True
        RaiseEvent mastering_read_response(Me, False)
    End Sub
End Class

''' <summary>
''' Reports the reading's progress (KB read of KB total) to master_erfassen:
''' watches leser's growing image file every 500 ms until leser is done.
''' </summary>
Public Class mastering_fortschritt
    Public Event mastering_fortschritt_response(ByVal obj As Object, ByVal max As Long, ByVal result As Long)

    Public leser As mastering_read

    Public Sub start()
        On Error Resume Next
        Dim ist As Long

        Do Until leser.fertig
            Threading.Thread.Sleep(500)
            ist = 0
            ist = FileLen(leser.ziel) \ 1024
            If Not leser.fertig Then RaiseEvent mastering_fortschritt_response(Me, leser.bytes_max \ 1024, ist)
        Loop
    End Sub
End Class
