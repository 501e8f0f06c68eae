' Bridges images and the native libwebp library, and loads ordinary images upright.
' Webp_Convert_Encode locks a Bitmap as 32-bit BGRA, encodes it lossily at quality 80 and writes
' the bytes to a file. Webp_Convert_Decode reads WebP bytes from a file or stream, checks the
' header for dimensions and decodes them into a 24-bit Bitmap. Every native call is gated by
' Webp_dll_x64_flg: while it is False, encoding does nothing and decoding returns Nothing.
' LoadImageWithOrientation uses GDI+ rather than libwebp and applies the EXIF Orientation tag
' before returning a detached Bitmap copy.
Option Strict On
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices
Module modWebP
    ''' <summary>
    ''' Lets the folder holding libwebp.dll be added to the DLL search path before the first libwebp
    ''' call loads it.
    ''' </summary>
    <DllImport("kernel32.dll", SetLastError:=True)>
    Public Function SetDllDirectory(ByVal lpPathName As String) As Boolean
    End Function

    Public Webp_dll_x64_flg As Boolean = False
    <DllImport("libwebp.dll", CallingConvention:=CallingConvention.Cdecl)>
    Private Function WebPEncodeBGRA(ByVal rgba As IntPtr, ByVal width As Integer, ByVal height As Integer, ByVal stride As Integer, ByVal quality_factor As Single, <Out> ByRef output As IntPtr) As Integer
    End Function
    <DllImport("libwebp.dll", CallingConvention:=CallingConvention.Cdecl)>
    Private Function WebPFree(ByVal p As IntPtr) As Integer
    End Function

    <DllImport("libwebp.dll", CallingConvention:=CallingConvention.Cdecl)>
    Private Function WebPDecodeBGRInto(ByVal rgba As IntPtr, ByVal dataSize As Integer, ByVal outputBuffer As IntPtr, ByVal outputBufferSize As Integer, ByVal Stride As Integer) As IntPtr
    End Function
    <DllImport("libwebp.dll", CallingConvention:=CallingConvention.Cdecl)>
    Private Function WebPGetInfo(ByVal rgba As IntPtr, ByVal dataSize As Integer, ByRef width As Integer, ByRef height As Integer) As Integer
    End Function

    Public Sub Webp_Convert_Encode(ByRef source As Bitmap, ByVal Output_FileName As String)
        If Webp_dll_x64_flg = False Then

        Else
            Dim bmpData As Imaging.BitmapData
            ' In memory, 32bppArgb is laid out as B, G, R, A bytes per pixel, which matches what
            ' WebPEncodeBGRA reads from Scan0 with the given stride.
            bmpData = source.LockBits(New Rectangle(0, 0, source.Width, source.Height), ImageLockMode.ReadOnly, PixelFormat.Format32bppArgb)
            System.Windows.Forms.Application.DoEvents()
            Dim outptr As IntPtr
            ' libwebp allocates the output buffer and returns its length in bytes.
            Dim size As Integer = WebPEncodeBGRA(bmpData.Scan0, source.Width, source.Height, bmpData.Stride, 80.0F, outptr)
            ' The bits stay locked until encoding ends, because the encoder reads Scan0 directly.
            source.UnlockBits(bmpData)
            Dim data As Byte() = New Byte(size - 1) {}
            Marshal.Copy(outptr, data, 0, size)
            System.IO.File.WriteAllBytes(Output_FileName, data)
            ' The buffer came from libwebp, so it is released with WebPFree, after the bytes are
            ' copied into managed memory.
            WebPFree(outptr)
        End If

    End Sub

    Public Function Webp_Convert_Decode(ByVal Input_FileName As String, ByVal st As System.IO.Stream) As Bitmap
        If Webp_dll_x64_flg = False Then
            Return Nothing
        End If
        Dim fileBytes As Byte() = Nothing
        ' A file name takes precedence over the stream. If the name is given but the file does not
        ' exist, the stream is ignored and the result is Nothing. A stream is copied from its
        ' current position.
        If Input_FileName IsNot Nothing Then
            If System.IO.File.Exists(Input_FileName) Then
                fileBytes = System.IO.File.ReadAllBytes(Input_FileName)
            End If
        ElseIf st IsNot Nothing Then
            Using memoryStream As New System.IO.MemoryStream()
                st.CopyTo(memoryStream)
                fileBytes = memoryStream.ToArray()
            End Using
        End If

        If fileBytes IsNot Nothing Then
            ' The bytes are pinned so that their address stays valid during the native calls; each
            ' return path frees the handle.
            Dim gch As GCHandle = GCHandle.Alloc(fileBytes, GCHandleType.Pinned)
            Dim addr As IntPtr = gch.AddrOfPinnedObject()
            Dim Output_Width As Integer
            Dim Output_Height As Integer
            ' WebPGetInfo returns 1 for a valid header and fills in the width and height; any
            ' other value returns Nothing.
            Dim ret As Integer = WebPGetInfo(addr, fileBytes.Length, Output_Width, Output_Height)
            If ret = 1 Then
                Dim tmp_img As New Bitmap(Output_Width, Output_Height, PixelFormat.Format24bppRgb)
                Dim tmpData As Imaging.BitmapData
                tmpData = tmp_img.LockBits(New Rectangle(0, 0, tmp_img.Width, tmp_img.Height), ImageLockMode.WriteOnly, tmp_img.PixelFormat)

                ' GDI+ pads each 24-bit row to a multiple of 4 bytes. For a width of 101, the
                ' stride is 304 rather than 303, so a height of 50 gives a buffer of 15200 bytes.
                Dim bufferSize As Integer = tmpData.Stride * Output_Height
                Dim unmanagedBuffer As IntPtr = Marshal.AllocHGlobal(bufferSize)
                ' Decoding uses the bitmap's own stride so the rows line up when copied into
                ' Scan0. A body that does not decode gives Nothing, as a bad header does.
                If WebPDecodeBGRInto(addr, fileBytes.Length, unmanagedBuffer, bufferSize, tmpData.Stride) = IntPtr.Zero Then
                    tmp_img.UnlockBits(tmpData)
                    tmp_img.Dispose()
                    gch.Free()
                    Marshal.FreeHGlobal(unmanagedBuffer)
                    Return Nothing
                End If
                Dim bufferData(bufferSize - 1) As Byte
                ' The pixels pass through a managed array, from the native buffer into the
                ' bitmap's locked Scan0.
                Marshal.Copy(unmanagedBuffer, bufferData, 0, bufferSize)

                Marshal.Copy(bufferData, 0, tmpData.Scan0, bufferSize)
                tmp_img.UnlockBits(tmpData)
                gch.Free()
                Marshal.FreeHGlobal(unmanagedBuffer)
                Return tmp_img
            End If
            gch.Free()
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' A file name takes precedence over the stream; with both Nothing the result is Nothing.
    ''' </summary>
    Public Function LoadImageWithOrientation(ByVal Input_FileName As String, ByVal st As System.IO.Stream) As Bitmap
        If st Is Nothing AndAlso Input_FileName Is Nothing Then Return Nothing
        Dim orgimg As System.Drawing.Image
        Try
            If Input_FileName Is Nothing Then
                orgimg = System.Drawing.Image.FromStream(st)
            Else
                orgimg = System.Drawing.Image.FromFile(Input_FileName)
            End If
        Catch ex As Exception
            ' An image that does not load gives Nothing, as Webp_Convert_Decode does.
            Return Nothing
        End Try

        ' This is the EXIF Orientation tag. Values 2 to 8 map to the flip or rotation that makes
        ' the image upright; 1, and any value not listed, leave it unchanged.
        Dim PropertyTagOrientation As Integer = &H112
        If orgimg.PropertyIdList.Contains(PropertyTagOrientation) Then
            ' Exifデータから向き情報を取得
            Dim orientation As Integer = BitConverter.ToUInt16(orgimg.GetPropertyItem(PropertyTagOrientation).Value, 0)

            ' 向きに応じて回転・反転
            Select Case orientation
                Case 2
                    orgimg.RotateFlip(RotateFlipType.RotateNoneFlipX)
                Case 3
                    orgimg.RotateFlip(RotateFlipType.RotateNoneFlipXY)
                Case 4
                    orgimg.RotateFlip(RotateFlipType.RotateNoneFlipY)
                Case 5
                    orgimg.RotateFlip(RotateFlipType.Rotate90FlipX)
                Case 6
                    orgimg.RotateFlip(RotateFlipType.Rotate90FlipNone)
                Case 7
                    orgimg.RotateFlip(RotateFlipType.Rotate90FlipY)
                Case 8
                    orgimg.RotateFlip(RotateFlipType.Rotate270FlipNone)
            End Select
        End If
        ' The copy is returned, so the original (and its file) is released here.
        Dim bmp As New Bitmap(orgimg)
        ' Disposing here releases the lock that Image.FromFile keeps on the source file.
        orgimg.Dispose()
        Return bmp
    End Function

End Module
