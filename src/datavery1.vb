' Checks that a USB stick holds an exact copy of a source folder. If the folder contains ucb.img,
' the stick's raw volume is compared block by block against that image. Otherwise every file in
' the source tree is compared with its counterpart on the stick through the native
' CheckFilesEqual. p1 is the entry point; the public fields dir1_, stick_, laufwerk_ and
' quellpfad_ must be set before calling it. Every check writes its outcome to fehler_, where empty
' means success, and progress goes out through the events while LOGprint writes a timestamped
' record to log.txt.
Imports System.IO
Imports System.security.cryptography
Imports System.Runtime.InteropServices

Public Class datavery1

    ''' <summary>
    ''' Win32 access, share and creation values passed to CreateFile when img_verify opens the raw
    ''' destination volume and the image file.
    ''' </summary>
    Private Const GENERIC_READ = &H80000000
    Private Const GENERIC_WRITE = &H40000000
    Private Const FILE_SHARE_READ = 1
    Private Const FILE_SHARE_WRITE = 2
    Private Const INVALID_HANDLE_VALUE = -1
    Private Const OPEN_EXISTING = 3

    ''' <summary>
    ''' The four geometry values come from the first 100 bytes of the image file; img_verify fills
    ''' them before it works out the block size.
    ''' </summary>
    Private geometry_zlinder As Long
    Private geometry_trackzylinder As Long
    Private geometry_sekttorencylinder As Long
    Private geometry_bytesektoren As Long


    ''' <summary>
    ''' Receives events from the raw-mode port object; no code here calls into it.
    ''' </summary>
    Public WithEvents RAWimage1 As RAWmode_Port1
    ''' <summary>
    ''' ist is the number of bytes compared so far, soll is the total expected from the header
    ''' geometry, and status is a language-file text.
    ''' </summary>
    Public Event img_verify_response1(ByVal obj As Object, ByVal port As String, ByVal ist As Long, ByVal soll As Long, ByVal status As String, ByVal rate As Long)


    Public dir1_ As System.IO.DirectoryInfo
    Public quellpfad_, laufwerk_, stick_ As String
    Public zähler As Long
    ''' <summary>
    ''' Reports the overall status during an image verify; every raise here passes 0 for the
    ''' counter, file and stick arguments.
    ''' </summary>
    Public Event refresh_1(ByVal obj As Object, ByVal zähler As String, ByVal datei As String, ByVal ii As String, ByVal status As String)
    ''' <summary>
    ''' Raised once per p1 run with the final result text.
    ''' </summary>
    Public Event done_very(ByVal obj As Object, ByVal result As String, ByVal ii As String)
    ''' <summary>
    ''' Raised for each file before suche compares it; zähler is the running count across all
    ''' folders.
    ''' </summary>
    Public Event done1(ByVal obj As Object, ByVal zähler As String, ByVal datei As String, ByVal ii As String)
    ''' <summary>
    ''' Shared result of the last check: empty means success, and any other text is the error. p1
    ''' clears it after reporting a failure.
    ''' </summary>
    Public fehler_ As String
    Public FileNR As Integer
    Public ph_drive As Integer



    ''' <summary>
    ''' Entry point for a manual check of one stick. It copies the public fields into locals and
    ''' runs either the image compare or the tree compare. It then turns fehler_ into a logged
    ''' message and a done_very event.
    ''' </summary>
    Public Sub p1()
        On Error GoTo fe
        ' The file counter starts over each run so that done1 counts from 1.
        zähler = 0


        Dim dir1 As System.IO.DirectoryInfo = dir1_
        Dim ii As Integer = (stick_)
        Dim laufwerk As String = laufwerk_
        Dim quellpfad As String = quellpfad_


        LOGprint(" - Stick " & (ii) & " manuelle Überprüfung gestartet")

        ' The presence of ucb.img in the source folder selects the raw image compare instead of
        ' the per-file compare.
        If System.IO.File.Exists(quellpfad & "ucb.img") And System.IO.File.Exists(quellpfad & "ucb.img") Then
            img_verify(laufwerk, quellpfad & "ucb.img", ii)
        Else
            suche(dir1, ii, laufwerk, quellpfad)

        End If

        ' Both paths leave their outcome only in fehler_, so it must be read here before it is
        ' cleared.
        If fehler_ = "" Then
            LOGprint(" - Stick " & (ii) & " manuelle Überprüfung erfolgreich")
            RaiseEvent done_very(Me, sprachdatei(26), ii)
        Else
            LOGprint(" - Stick " & (ii) & " manuelle Überprüfung fehlerhaft : " & fehler_)
            RaiseEvent done_very(Me, sprachdatei(33), ii)
            fehler_ = ""
        End If
        Exit Sub
fe:
        ' A runtime error is reported with text 25.
        RaiseEvent done_very(Me, sprachdatei(25), ii)

    End Sub

    ''' <summary>
    ''' Walks the source tree depth-first. Each file is compared with the file at the same relative
    ''' path under laufwerk, and the walk stops at the first failure, leaving its text in fehler_.
    ''' </summary>
    Public Sub suche(ByVal dir As System.IO.DirectoryInfo, ByVal ii As Integer, ByVal laufwerk As String, ByVal quellpfad As String)
        Dim datei As System.IO.FileInfo
        Dim subdir As System.IO.DirectoryInfo
        ' Clearing here is needed because the subfolder loop below uses a non-empty fehler_ as its
        ' stop signal.
        fehler_ = ""
        For Each datei In dir.GetFiles()
            zähler = zähler + 1

            RaiseEvent done1(Me, zähler, datei.Name, ii)
            Dim datei_, error_ As String

            ' The relative path is cut off using the length of the field quellpfad_, not the
            ' parameter. For example, quellpfad_ "C:\src\" and file "C:\src\a\b.txt" give
            ' "a\b.txt", so the target becomes "E:\a\b.txt" when laufwerk is "E:\".
            datei_ = Right(datei.FullName, Len(datei.FullName) - Len(quellpfad_))
            If System.IO.File.Exists(laufwerk & datei_) = False Then
                error_ = Replace(sprachdatei(31), "&ii&", " " & CStr(ii))
                fehler_ = "Achtung : bei Stick " & CStr(ii) & " wurden nicht alle Daten kopiert!  " & laufwerk & datei_
                Exit Sub
            Else

                fehler_ = "0"
                ' The native Integer result is converted to text here; results 0 and 1 both count
                ' as a pass.
                fehler_ = CheckFilesEqual(ii, datei.FullName, laufwerk & datei_, True)
                If (fehler_ <> "0") And (fehler_ <> "1") Then
                    fehler_ = fehler_ & "//  File : " & datei.FullName
                    Exit Sub
                Else
                    fehler_ = ""
                End If

            End If
        Next

        ' Subfolders are visited only after all files of this folder have passed. A failure in one
        ' subfolder stops the loop before the next one starts.
        For Each subdir In dir.GetDirectories()
            If fehler_ <> "" Then
                Exit Sub
            End If
            suche(subdir, ii, laufwerk, quellpfad)

        Next subdir
    End Sub

    ''' <summary>
    ''' Returns the SHA-512 of a file as 128 uppercase hex digits. Each byte is padded to two
    ''' digits, so byte 10 gives "0A". A missing file gives the text "Datei nicht gefunden", and a
    ''' runtime error gives Nothing.
    ''' </summary>
    Public Function getHash(ByVal input2 As String) As String
        On Error GoTo fe
        If File.Exists(input2) = False Then
            Return "Datei nicht gefunden"
        End If


        Dim lenn As Long = FileLen(input2)
        Dim hash() As Byte
        Dim sp, bt As String
        sp = ""
        bt = ""
        Dim dateistrom As New FileStream(input2, FileMode.Open, FileAccess.Read, FileShare.Read, 8192)
        Dim sha As New SHA512Managed
        hash = sha.ComputeHash(dateistrom)
        dateistrom.Close()

        Dim i As Integer
        For i = 0 To hash.Length - 1 Step 1
            bt = Hex(hash(i))
            If Len(bt) = 1 Then
                bt = "0" & bt
            End If
            sp = sp & bt
        Next i



        Return sp

fe:
        ' The stream is closed on the error path as well, so the file is not left open.
        If Not dateistrom Is Nothing Then dateistrom.Close()

    End Function


    ''' <summary>
    ''' Runs the native DirectCompare for ucb.img under ziel on drive ph_drive and port ii. A
    ''' negative result becomes the error text in fehler_. The outcome is carried only by fehler_,
    ''' and the function's return value stays 0.
    ''' </summary>
    Function prüfen_img(ByVal ii As Integer, ByVal quelle As String, ByVal ziel As String) As Integer
        On Error GoTo fe
        fehler_ = ""
        Dim rv As Integer
        rv = DirectCompare(ziel & "ucb.img", ph_drive, ii)

        If rv < 0 Then
            fehler_ = "verify Fehler : " & CStr(rv)
            Exit Function
        Else
            fehler_ = ""
            Exit Function
        End If
fe:
        fehler_ = "Systemfehler : " & Err.Description

    End Function

    ''' <summary>
    ''' Rebuilds a fresh temp\stickN folder, lets the native ref01 routines write reference files
    ''' into it, and then compares Result.Txt and SD_REF.2 there with the copies under quelle. The
    ''' first failing step sets fehler_ and ends the function.
    ''' </summary>
    Function prüfen_img_ref(ByVal ii As Integer, ByVal ziel As String, ByVal quelle As String) As Integer
        On Error GoTo fe

        fehler_ = ""
        If Directory.Exists(Application.StartupPath & "\temp") = False Then
            Directory.CreateDirectory(Application.StartupPath & "\Temp")
        End If
        If Directory.Exists(Application.StartupPath & "\temp\stick" & CStr(ii)) = False Then
            Directory.CreateDirectory(Application.StartupPath & "\Temp\stick" & CStr(ii))
        Else
            ' Any earlier folder for this stick is deleted with its contents, so that only files
            ' written by this run are compared.
            Directory.Delete(Application.StartupPath & "\Temp\stick" & CStr(ii), True)
            Directory.CreateDirectory(Application.StartupPath & "\Temp\stick" & CStr(ii))
        End If


        If Struktur(Application.StartupPath & "\temp\stick" & CStr(ii)) = 0 Then
            ' Struktur 1 war erfolgreich
            Dim ergebnis2 As Boolean = struktur2(Asc(Left(ziel, 1)))
            If ergebnis2 = True Then
                'struktur 2 erfolgreich

            Else
                fehler_ = "Strukturfehler beim Erzeugen der temp REF2=" & CStr(ergebnis2)
                Exit Function
            End If
        Else
                fehler_ = "Strukturfehler beim erzeugen der temp REF1=" & CStr(Struktur(Application.StartupPath & "\temp\stick" & CStr(ii)))
            Exit Function
        End If


        fehler_ = CheckFilesEqual(ii, Application.StartupPath & "\temp\stick" & CStr(ii) & "\Result.Txt", quelle & "Result.Txt", True)
        If fehler_ = "0" Or fehler_ = "1" Then
            fehler_ = ""
        Else
            fehler_ = "Result.txt error - verify Fehler " & fehler_
            Exit Function
        End If

        fehler_ = CheckFilesEqual(ii, Application.StartupPath & "\temp\stick" & CStr(ii) & "\SD_REF.2", quelle & "SD_REF.2", True)
        If fehler_ = "0" Or fehler_ = "1" Then
            fehler_ = ""
        Else
            fehler_ = "REF2 error - verify Fehler " & fehler_

            Exit Function
        End If


        Exit Function
fe:
        fehler_ = "Systemfehler : " & Err.Description
    End Function

    ''' <summary>
    ''' Hands the folder path to the native SetFilePath. A native result of 0 maps to -1 (failure),
    ''' and any other result maps to 0 (success).
    ''' </summary>
    Function Struktur(ByVal f As String) As Integer
        Dim val As Integer
        val = SetFilePath(f)
        If (0 = val) Then
            Return -1
        End If

        Return 0


    End Function

    ''' <summary>
    ''' Calls the native CreateStructure for the drive letter code; here a native result of 0 means
    ''' success.
    ''' </summary>
    Function struktur2(ByVal f As Byte) As Boolean
        Dim retval As Integer
        retval = CreateStructure(f)
        If (0 = retval) Then
            Return True
        Else
            Return False
        End If

    End Function

    <DllImport("ref01.dll", EntryPoint:="SetFilePath", CharSet:=CharSet.Ansi)>
    Private Shared Function SetFilePath(ByVal pfad As String) As Integer
    End Function

    <DllImport("ref01.dll", EntryPoint:="CreateStructure", CharSet:=CharSet.Ansi)>
    Private Shared Function CreateStructure(ByVal laufwerk As Byte) As Integer
    End Function

    Private Declare Function Get_PDI Lib "oem_usb_support.dll" (ByVal stick As Integer, ByRef a As Integer, ByRef b As Integer, ByRef c As Integer, ByRef d As Integer) As Boolean
    Private Declare Function Read_DI Lib "oem_usb_support.dll" (ByVal stick As Integer, ByVal laufwerk As Integer, ByVal a As Integer, ByVal b As Integer, ByRef c As String) As Boolean
    Private Declare Function DirectCompare Lib "oem_usb_support.dll" (ByRef quelldatei As String, ByVal laufwerk As Integer, ByVal port As Integer) As Integer

    <DllImport("oem_usb_support.dll", EntryPoint:="Get_USB_Information2", CharSet:=CharSet.Ansi)>
    Private Shared Function Get_USB_Information2(ByVal update As Boolean, ByVal kommando As Integer, ByVal extra As Integer) As String
    End Function

    <DllImport("oem_usb_support.dll", EntryPoint:="CheckFilesEqual", CharSet:=CharSet.Ansi)>
    Private Shared Function CheckFilesEqual(ByVal port As Integer, ByVal pfad1 As String, ByVal pfad2 As String, ByVal ext As Boolean) As Integer
    End Function


    ''' <summary>
    ''' Appends one line to log.txt in the program folder, made of Now() followed directly by the
    ''' message with no separator. The file is opened in shared mode and closed after every line.
    ''' </summary>
    Public Function LOGprint(ByVal message As String)

        Dim versuche As Long = 0
        On Error GoTo fe
nochmal:


        FileNR = FreeFile()
        FileOpen(FileNR, Application.StartupPath & "\log.txt", OpenMode.Append, OpenAccess.Write, OpenShare.Shared)
        PrintLine(FileNR, Now() & message)
        FileClose(FileNR)

        Exit Function
fe:
        ' On failure the file number is closed and the write is tried again from nochmal. With the
        ' counter limit, at most six attempts are made before the message is dropped.
        FileClose(FileNR)
        versuche = versuche + 1
        If versuche > 5 Then Exit Function
        Resume nochmal

    End Function

    ''' <summary>
    ''' Compares the raw contents of the stick volume with an image file made of a 100-byte geometry
    ''' header followed by the volume data. Each error path sets its own code in fehler_, logs it
    ''' and closes the open handles.
    ''' </summary>
    Sub img_verify(ByVal ziel As String, ByVal quelle As String, ByVal port As String)
        On Error GoTo fe
        Dim zieldrive, quelldrive As Long
        Dim drivenr As Long = 0
        Dim quelllen, bytes2read, byteswritten As Long
        Dim dest As String
        Dim source As String
        Dim ref As String
        Dim bolFunctionReturnValue As Boolean

        fehler_ = ""

        source = quelle
        ' Turns a path such as "E:\" into the raw volume path "\\.\E:", so that the stick's
        ' sectors are read directly from offset 0.
        dest = "\\.\" & Left(ziel, 2)
        ref = source
        Dim fs As String = source
        zieldrive = CreateFile(dest, GENERIC_READ Or GENERIC_WRITE, FILE_SHARE_READ Or FILE_SHARE_WRITE, 0, OPEN_EXISTING, 0, 0)

        If zieldrive = INVALID_HANDLE_VALUE Then
            fehler_ = "001"
            LOGprint("Port " & port & " - IMG verify Error : can not read destination handle")
            CloseHandle(zieldrive)
            Exit Sub
        End If
        ' The destination volume is locked before reading and is dismounted and unlocked only on
        ' the success path at the end.
        If LockVolume2(zieldrive) = False Then
            LOGprint("Port " & port & " - IMG verify Error : can not protect destination drive")
            fehler_ = "01"
            CloseHandle(zieldrive)
            Exit Sub
        End If

        quelldrive = CreateFile(source, GENERIC_READ, FILE_SHARE_READ, 0, OPEN_EXISTING, 0, 0)
        If quelldrive = INVALID_HANDLE_VALUE Then
            LOGprint("Port " & port & " - IMG verify Error : can not read source handle")
            fehler_ = "02"
            CloseHandle(zieldrive)
            Exit Sub
        End If
        Dim buffer(), buffer2() As Byte
        ReDim buffer(99)
        ' This read consumes the 100-byte header, so the image position now lines up with sector 0
        ' of the volume.
        bolFunctionReturnValue = ReadFile(quelldrive, buffer, 100, quelllen, IntPtr.Zero)


        Dim i As Long = 0

        ' Each field is 10 bytes. The decimal values of the bytes are joined as text and parsed,
        ' so bytes 0,0,0,0,0,0,0,0,1,5 give "0000000015", which is 15. A value too large for CInt
        ' raises an error and goes to fe.
        geometry_zlinder = CInt(buffer(i + 0) & buffer(i + 1) & buffer(i + 2) & buffer(i + 3) & buffer(i + 4) & buffer(i + 5) & buffer(i + 6) & buffer(i + 7) & buffer(i + 8) & buffer(i + 9))
        i = 10

        geometry_trackzylinder = CInt(buffer(i + 0) & buffer(i + 1) & buffer(i + 2) & buffer(i + 3) & buffer(i + 4) & buffer(i + 5) & buffer(i + 6) & buffer(i + 7) & buffer(i + 8) & buffer(i + 9))
        i = 20

        geometry_sekttorencylinder = CInt(buffer(i + 0) & buffer(i + 1) & buffer(i + 2) & buffer(i + 3) & buffer(i + 4) & buffer(i + 5) & buffer(i + 6) & buffer(i + 7) & buffer(i + 8) & buffer(i + 9))
        i = 30

        geometry_bytesektoren = CInt(buffer(i + 0) & buffer(i + 1) & buffer(i + 2) & buffer(i + 3) & buffer(i + 4) & buffer(i + 5) & buffer(i + 6) & buffer(i + 7) & buffer(i + 8) & buffer(i + 9))


        Dim geometry_zylinder0, quelllen_ges As Long


        geometry_zylinder0 = geometry_zlinder
        ' One block is one cylinder's worth of bytes; for example, 255 tracks × 63 sectors × 512
        ' bytes = 8,225,280 bytes. The total expected is the cylinder count times this size.
        bytes2read = geometry_trackzylinder * geometry_sekttorencylinder * geometry_bytesektoren
        quelllen_ges = geometry_zlinder * bytes2read

        ReDim buffer(bytes2read)

        ReDim buffer2(bytes2read)
        RaiseEvent refresh_1(Me, 0, 0, 0, sprachdatei(16))
        Dim ti, ti2 As Single
        ti = timer()
        Dim groesse_gesamt As Long = 0


        ' The counter runs down from the cylinder count to 1, so there is one block per cylinder.
        ' geometry_zlinder - geometry_zylinder0 in the log messages is the 0-based block index.
        For geometry_zylinder0 = geometry_zylinder0 To 1 Step -1
            Debug.WriteLine(geometry_zylinder0)

            If copystop = 1 Then
                LOGprint("Port " & port & " - IMG verify canceled")
                fehler_ = "08"
                CloseHandle(zieldrive)
                CloseHandle(quelldrive)


                RaiseEvent refresh_1(Me, 0, 0, 0, sprachdatei(23))
                Exit Sub
            End If

            bolFunctionReturnValue = ReadFile(quelldrive, buffer, bytes2read, quelllen, IntPtr.Zero)

            If bolFunctionReturnValue = True And quelllen <> 0 Then
                ' Exactly as many bytes are read from the stick as the image read returned, so
                ' both buffers hold the same span.
                bolFunctionReturnValue = ReadFile(zieldrive, buffer2, quelllen, byteswritten, IntPtr.Zero)

                ti2 = timer()
                If bolFunctionReturnValue = False Or quelllen <> byteswritten Then

                    LOGprint("Port " & port & " - IMG verify Error:  could not read all data from Flash numblock: " & CStr(geometry_zlinder - geometry_zylinder0) & "/" & CStr(geometry_sekttorencylinder))
                    fehler_ = "032"
                    CloseHandle(zieldrive)
                    CloseHandle(quelldrive)


                    RaiseEvent refresh_1(Me, 0, 0, 0, sprachdatei(25))
                    Exit Sub
                Else

                    If vergleichen(buffer, buffer2) = False Then
                        LOGprint("Port " & port & " - IMG verify Error:  bad data on numblock: " & CStr(geometry_zlinder - geometry_zylinder0) & "/" & CStr(geometry_sekttorencylinder))
                        fehler_ = "033"
                        CloseHandle(zieldrive)
                        CloseHandle(quelldrive)

                        RaiseEvent refresh_1(Me, 0, 0, 0, sprachdatei(25))
                        Exit Sub
                    Else
                        groesse_gesamt = groesse_gesamt + quelllen
                        ' The progress event is raised only after some milliseconds have passed.
                        ' Its rate argument is the start time, as the handlers take it.
                        If ti2 - ti <> 0 Then
                            RaiseEvent img_verify_response1(Me, port, groesse_gesamt, quelllen_ges, sprachdatei(53), ti)
                        End If
                    End If
                End If
            Else
                LOGprint("Port " & port & " - IMG verify Error :  can not be read all Data : numblck: " & CStr(geometry_zlinder - geometry_zylinder0) & "/" & CStr(geometry_sekttorencylinder))
                fehler_ = "04"
                CloseHandle(zieldrive)
                CloseHandle(quelldrive)

                RaiseEvent refresh_1(Me, 0, 0, 0, sprachdatei(25))
                Exit Sub

            End If

        Next geometry_zylinder0


        ' After the whole cylinders, the bytes left in the image beyond the header are compared as
        ' one final block. For example, a 1,000-byte file with 800 bytes compared leaves 1000 -
        ' 800 - 100 = 100 bytes.
        Dim sectors_total As Long = FileLen(quelle)


        If groesse_gesamt < sectors_total - 100 Then

            bytes2read = sectors_total - groesse_gesamt - 100
            Debug.WriteLine("Restblock: " & CStr(bytes2read))
            ReDim buffer(bytes2read)

            ReDim buffer2(bytes2read)


            ti = -(ti2 = timer)
            bolFunctionReturnValue = ReadFile(quelldrive, buffer, bytes2read, quelllen, IntPtr.Zero)
            If bolFunctionReturnValue = True And quelllen <> 0 Then
                ' The start time is taken again just before the stick read, so the progress check
                ' below measures only this final read.
                ti = timer()
                bolFunctionReturnValue = ReadFile(zieldrive, buffer2, quelllen, byteswritten, IntPtr.Zero)

                ti2 = timer()
                If bolFunctionReturnValue = False Or quelllen <> byteswritten Then

                    LOGprint("Port " & port & " - IMG verify Error:  could not read last sector")
                    fehler_ = "05"
                    CloseHandle(zieldrive)
                    CloseHandle(quelldrive)
                    Exit Sub
                Else

                    If vergleichen(buffer, buffer2) = False Then
                        LOGprint("Port " & port & " - IMG verify Error:  bad data on last sector ")
                        fehler_ = "055"
                        CloseHandle(zieldrive)
                        CloseHandle(quelldrive)
                        Exit Sub
                    Else
                        groesse_gesamt = groesse_gesamt + quelllen
                        If ti2 - ti <> 0 Then
                            RaiseEvent img_verify_response1(Me, port, groesse_gesamt, quelllen_ges, sprachdatei(53), ti)
                        End If
                    End If
                End If
            Else
                LOGprint("Port " & port & " - Verify Error :  can not be read last sector")
                fehler_ = "06"
                CloseHandle(zieldrive)
                CloseHandle(quelldrive)
                Exit Sub

            End If

        End If

        DismountVolume(zieldrive)
        UnlockVolume(zieldrive)
        CloseHandle(zieldrive)
        CloseHandle(quelldrive)

        RaiseEvent refresh_1(Me, 0, 0, 0, sprachdatei(26))
        Exit Sub
fe:
        ' Handles are closed only if they were opened, because the error can occur before either
        ' CreateFile call has run.
        If zieldrive <> 0 And zieldrive <> INVALID_HANDLE_VALUE Then CloseHandle(zieldrive)
        If quelldrive <> 0 And quelldrive <> INVALID_HANDLE_VALUE Then CloseHandle(quelldrive)
        LOGprint("Port " & port & " - IMG Write Error: " & Err.Description)
        fehler_ = "07"
        RaiseEvent refresh_1(Me, 0, groesse_gesamt, 0, "err=" & Err.Description)

    End Sub

    ''' <summary>
    ''' Returns True only when both arrays have the same length and every byte matches; it stops at
    ''' the first difference.
    ''' </summary>
    Function vergleichen(ByVal array01() As Byte, ByVal array02() As Byte) As Boolean

        If array01.Length <> array02.Length Then
            Return False
        End If
        Dim i As Integer
        For i = 0 To array01.Length - 1
            If array01(i) <> array02(i) Then
                Return False
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' Milliseconds since midnight from the local clock; for example, 13:05:07.250 gives
    ''' 47,107,250. The value restarts from 0 at midnight.
    ''' </summary>
    Private Function timer() As Long
        Dim z As Date
        z = Now()
        Return (z.Hour * 3600 + z.Minute * 60 + z.Second) * 1000 + z.Millisecond ' "ticks" darstellung
    End Function

End Class
