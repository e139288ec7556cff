' Extracts the preview image embedded in a drawing file and rebuilds it as a standard bitmap,
' returned either as an in-memory Image or written to a file. Both functions follow the same path.
' They read a pointer near the start of the file, check a version byte, and read a record giving
' the image's offset and length. They then confirm an 8-bit info header and prefix the raw image
' bytes with a new 14-byte bitmap file header. Failed checks return Nothing or 0, and exceptions
' are shown in a message box instead of being thrown.
Option Explicit On

Imports System.drawing
Imports System.IO

Public Class clsDwgThumbnail
    ''' <summary>
    ''' FileGet reads these fields packed one after another, so the record spans 9 bytes: a type
    ''' byte, then the image's zero-based offset and its length within the drawing file.
    ''' </summary>
    Private Structure IMGREC
        Dim bytType As Byte
        Dim lngStart As Int32
        Dim lngLen As Int32
    End Structure

    Private Structure BITMAPINFOHEADER
        Dim biSize As Int32
        Dim biWidth As Int32
        Dim biHeight As Int32
        Dim biPlanes As Int16
        Dim biBitCount As Int16
        Dim biCompression As Int32
        Dim biSizeImage As Int32
        Dim biXPelsPerMeter As Int32
        Dim biYPelsPerMeter As Int32
        Dim biClrUsed As Int32
        Dim biClrImportant As Int32
    End Structure

    ''' <summary>
    ''' FilePut writes these five fields back to back as 14 bytes, and bfSize and both reserved
    ''' fields stay zero.
    ''' </summary>
    Private Structure BITMAPFILEHEADER
        Dim bfType As Int16
        Dim bfSize As Int32
        Dim bfReserved1 As Int16
        Dim bfReserved2 As Int16
        Dim bfOffBits As Int32
    End Structure

    Public Shared Function DwgPreviewAsImage(ByVal strFile As String) As Image
        Dim fhBIN As BITMAPFILEHEADER
        Dim bytVersion As Byte
        Dim block(-1) As Byte
        Dim dwFilePart As Int32

        Dim irLOC As IMGREC
        Dim ihHeader As BITMAPINFOHEADER
        Dim intF As Integer
        Dim dwgThumb As Image = Nothing
        Dim msThumb As MemoryStream
        Dim bwWriter As BinaryWriter
        DwgPreviewAsImage = Nothing
        Try
            If Len(Dir(strFile, FileAttribute.Normal)) = 0 Then Exit Function
            intF = FreeFile()
            FileOpen(intF, strFile, OpenMode.Binary, OpenAccess.Read)
            ' Binary-mode positions are 1-based, so position 14 is byte offset 13. The Int32 read
            ' there locates the version byte.
            Seek(intF, 14)
            FileGet(intF, dwFilePart)
            FileGet(intF, bytVersion, dwFilePart + 21)
            If bytVersion <> 2 Then
                FileClose(intF)
                Exit Function
            End If
            ' Seek now gives the position just after the version byte, and the image record is
            ' located from there.
            dwFilePart = CType(Seek(intF), Int32)
            FileGet(intF, irLOC, dwFilePart + 9)
            ' Rejects a record whose range is negative, empty or runs past the end of the file.
            ' The sum is done in Long so that start plus length cannot overflow Int32.
            If irLOC.lngStart < 0 OrElse irLOC.lngLen <= 0 OrElse CLng(irLOC.lngStart) + CLng(irLOC.lngLen) > LOF(intF) Then
                FileClose(intF)
                Exit Function
            End If
            ' Adding 1 turns the record's zero-based offset into a file position. The info header
            ' is the first thing in the image data.
            Seek(intF, irLOC.lngStart + 1)
            FileGet(intF, ihHeader)
            If ihHeader.biBitCount <> 8 Then
                FileClose(intF)
                Exit Function
            End If
            ' ReDim takes an upper bound, so the buffer holds lngLen + 1 bytes.
            ReDim block(irLOC.lngLen)
            ' The pixels follow the 14-byte file header, the info header and the palette.
            fhBIN.bfOffBits = irLOC.lngLen - ihHeader.biSizeImage + 14
            ' Written little-endian, &H4D42 gives the bytes B then M. For a 40-byte info header, a
            ' 1024-byte palette and 10000 pixel bytes, lngLen is 11064, so bfOffBits is 11064 -
            ' 10000 + 14 = 1078.
            fhBIN.bfType = &H4D42S
            Seek(intF, irLOC.lngStart + 1)
            FileGet(intF, block)
            FileClose(intF)
            intF = FreeFile()
            msThumb = New MemoryStream
            bwWriter = New BinaryWriter(msThumb)
            bwWriter.Write(fhBIN.bfType)
            bwWriter.Write(fhBIN.bfSize)
            bwWriter.Write(fhBIN.bfReserved1)
            bwWriter.Write(fhBIN.bfReserved2)
            bwWriter.Write(fhBIN.bfOffBits)
            bwWriter.Write(block)
            ' The decoder reads from the stream's position, which is at the end after writing. The
            ' image is copied, as one read from a stream needs that stream open while it is used.
            msThumb.Position = 0
            Using imgStream As Image = Image.FromStream(msThumb)
                dwgThumb = New Bitmap(imgStream)
            End Using
            bwWriter.Close()
            msThumb.Close()
        Catch cExcept As Exception
            FileClose(intF)
            MsgBox(cExcept.ToString)
        End Try
        ' This is Nothing unless every check passed and decoding succeeded.
        DwgPreviewAsImage = dwgThumb
    End Function

    ''' <summary>
    ''' Returns the version byte, which is 2, when the bitmap was written, and 0 otherwise.
    ''' </summary>
    Public Shared Function DwgPreviewAsFile(ByVal strFile As String, ByVal sFile As String) As Short
        'EXTRACT OUR DRAWING PREVIEW (THUMBNAIL) FROM DRAWING (IF AVAILABLE)

        Dim fhBIN As BITMAPFILEHEADER
        Dim ihHeader As BITMAPINFOHEADER

        Dim block(-1) As Byte

        Dim intF As Int32
        Dim irLOC As IMGREC
        Dim bytVersion As Byte
        Dim dwFilePart As Int32
        Dim fiSave As New FileInfo(sFile)
        DwgPreviewAsFile = 0
        Try
            If Len(Dir(strFile, FileAttribute.Normal)) = 0 Then Exit Try
            intF = FreeFile()
            FileOpen(intF, strFile, OpenMode.Binary, OpenAccess.Read)
            Seek(intF, 14)
            FileGet(intF, dwFilePart)
            FileGet(intF, bytVersion, dwFilePart + 21)
            If bytVersion <> 2 Then
                FileClose(intF)
                Exit Try
            End If
            dwFilePart = CType(Seek(intF), Int32)
            FileGet(intF, irLOC, dwFilePart + 9)
            If irLOC.lngStart < 0 OrElse irLOC.lngLen <= 0 OrElse CLng(irLOC.lngStart) + CLng(irLOC.lngLen) > LOF(intF) Then
                FileClose(intF)
                Exit Try
            End If
            Seek(intF, irLOC.lngStart + 1)
            FileGet(intF, ihHeader)
            If ihHeader.biBitCount <> 8 Then
                FileClose(intF)
                Exit Try
            End If
            ReDim block(irLOC.lngLen)
            fhBIN.bfOffBits = irLOC.lngLen - ihHeader.biSizeImage + 14
            fhBIN.bfType = &H4D42S
            Seek(intF, irLOC.lngStart + 1)
            FileGet(intF, block)
            FileClose(intF)
            intF = FreeFile()
            ' The old target is deleted first because binary mode does not truncate, so a shorter
            ' new image would otherwise leave stale trailing bytes.
            If fiSave.Exists Then fiSave.Delete()
            FileOpen(intF, sFile, OpenMode.Binary, OpenAccess.Write)
            ' The 14-byte header fills positions 1 to 14, so the image bytes start at position 15,
            ' which matches the 14 added into bfOffBits.
            FilePut(intF, fhBIN, 1)
            FilePut(intF, block, 15)
            FileClose(intF)
            intF = FreeFile()
            FileOpen(intF, sFile, OpenMode.Binary, OpenAccess.Read)
            FileGet(intF, block, 1)
            FileGet(intF, ihHeader, 15)
            FileClose(intF)
            DwgPreviewAsFile = bytVersion
        Catch cExcept As Exception
            FileClose(intF)
            MsgBox(cExcept.ToString)
        End Try
    End Function
End Class
