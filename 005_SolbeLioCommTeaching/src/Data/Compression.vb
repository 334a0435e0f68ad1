Namespace Data

Public Class Compression
    Public Delegate Sub SendPacketDelegate(ByVal Packet() As Byte)

    'Helper class that contains calls to zlib functions.

    'Compress a buffer to a fixed output buffer.
    'A single input buffer will be split across multiple output buffers.
    Public Declare Function CompressToFixedOutput Lib "commzlib.dll" Alias "CompressToFixedOutput" (ByVal Input As IntPtr, ByVal Output As IntPtr, ByVal PacketSize As Int32, ByVal InputLength As Int32, ByRef LengthCompressed As Int32, ByRef OutPutLength As Int32, ByVal Level As Int32) As Int32

    'Uncompress a single compressed buffer to an uncompressed buffer
    Public Declare Function UncompressFromFixedOutput Lib "commzlib.dll" Alias "UncompressFromFixedOutput" (ByVal dest As IntPtr, ByRef destLen As Int32, ByVal src As IntPtr, ByVal srcLen As Int32) As Int32

    'Compress a buffer to a single compress buffer
    'The lengths are zlib's uLong, 64 bits on Debian amd64, where the .dll.config maps commzlib.dll to libz.so.1.
    Public Declare Function compress2 Lib "commzlib.dll" (ByVal dest As IntPtr, ByRef destLen As Long, ByVal src As IntPtr, ByVal srcLen As Long, ByVal level As Int32) As Int32

    'Uncompress a single compressed buffer to an uncompressed buffer
    Public Declare Function uncompress Lib "commzlib.dll" (ByVal dest As IntPtr, ByRef destLen As Long, ByVal src As IntPtr, ByVal srcLen As Long) As Int32

    Private Sub New()
    End Sub

    Public Shared Sub CompressToPacket(ByVal Buf() As Byte, ByVal PacketSize As Int32, ByVal PacketHeader() As Byte, ByVal Destination As SendPacketDelegate)
        CompressToPacket(Buf, PacketSize, PacketHeader, Destination, 3)
    End Sub

    Public Shared Function CompressToPacket(ByVal Buf() As Byte, ByVal PacketSize As Int32, ByVal PacketHeader() As Byte, ByVal Destination As SendPacketDelegate, ByVal CompressionLevel As Int32) As Int32
        'Compress the given buffer into multiple packets.
        'Each packet starts with the given packet header, followed by 4 bytes that contain the position in the original buffer,
        'followed by 4 bytes that contain the number of bytes of the buffer consumed, followed by the data at the compression level given.

        'Returns the number of packets created.
        'Return 1 is nothing to compress.

        'Make sure nothing weird happens if the input array is empty
        'Do not try encoding a NULL length packet as this causes a loop on the receiver and other badness.

        Dim Position, PacketCounter, TempCounter, LengthCompressed As Int32

        Dim HeaderLength As Int32
        If PacketHeader IsNot Nothing Then HeaderLength = PacketHeader.Length

        If Buf.Length = 0 Then
            Dim Final(8 + HeaderLength - 1) As Byte


            If HeaderLength > 0 Then PacketHeader.CopyTo(Final, 0)
            Destination.Invoke(Final)
            Return 1
        End If


        'Allocate a buffer big enough for the compressed data
        Dim CompressedBuffer(CInt((PacketSize - 8) * 1.01) + 11) As Byte

        'The packet header consists:
        '4 bytes position
        '4 bytes length un-compressed 
        'Also throw in the packet header so that the compressed data stream does not
        'need to be copied.

        Dim CompressedOutput(HeaderLength + PacketSize - 1) As Byte

        'Loop through the code, emitting packets to the given delegate.
        Dim CompressedLength As Int32
        Dim CompressedBufferHandle As Runtime.InteropServices.GCHandle
        Dim CompressedOutputHandle As Runtime.InteropServices.GCHandle

        PacketCounter = 0
        While TempCounter < Buf.Length
            CompressedBufferHandle = Runtime.InteropServices.GCHandle.Alloc(Buf, Runtime.InteropServices.GCHandleType.Pinned) 'Pin the original data
            CompressedOutputHandle = Runtime.InteropServices.GCHandle.Alloc(CompressedBuffer, Runtime.InteropServices.GCHandleType.Pinned) 'Pin the compressed data

            'Compress the next chunk of data
            CompressedLength = CompressToFixedOutput( _
                Runtime.InteropServices.Marshal.UnsafeAddrOfPinnedArrayElement(Buf, TempCounter), _
                Runtime.InteropServices.Marshal.UnsafeAddrOfPinnedArrayElement(CompressedBuffer, 0), _
                PacketSize - 8, _
                Buf.Length - TempCounter, _
                LengthCompressed, _
                Position, _
                CompressionLevel)
            CompressedBufferHandle.Free()
            CompressedOutputHandle.Free()

            If Position + HeaderLength + 8 > CompressedOutput.Length Then
                ReDim CompressedOutput(Position + HeaderLength + 8 - 1)
            End If

            'Ease memory fragmentation by reducing it.
            If ((Position + HeaderLength + 8 + 32) < CompressedOutput.Length) Then
                ReDim CompressedOutput(Position + HeaderLength + 8 - 1)
            End If

            'Copy data to the buffer.
            'put the header in place
            If HeaderLength > 0 Then
                PacketHeader.CopyTo(CompressedOutput, 0)
            End If
            'Put the "original" position in the header
            BitConverter.GetBytes(TempCounter).CopyTo(CompressedOutput, HeaderLength + 0)
            'length of compession
            BitConverter.GetBytes(LengthCompressed).CopyTo(CompressedOutput, HeaderLength + 4)
            'copy compressed buffer to output buffer
            Array.Copy(CompressedBuffer, 0, CompressedOutput, HeaderLength + 8, Position)


            TempCounter += LengthCompressed

            'Emit a packet to the destination delegate.
            'At this point, CompressedOutput has the output buffer and Position the number of bytes we wrote to it.
            'Transfer control to the callback function.
            Destination.Invoke(CompressedOutput)
            PacketCounter += 1
        End While

        Return PacketCounter
    End Function


    Public Shared Sub DecompressToBuffer(ByVal Packet() As Byte, ByVal Buffer() As Byte)
        DecompressToBuffer(Packet, Buffer, 0)
    End Sub

    Public Shared Sub DecompressToBuffer(ByVal Packet() As Byte, ByVal Buffer() As Byte, ByVal HeaderLength As Int32)
        'Given a multipart packet, uncompress it into the given output buffer.
        'The byte array holding Packet should be at least LengthCompressed long with the
        'uncompressed data (Actually at least LengthCompressed, assume the packet size if buffer space)

        'Buffer MUST be at least as big as the largest packet; otherwise this will cause a lot of memory issues.

        Dim LengthCompressed As Int32
        Dim Position As Int32
        Dim Res As Int32
        Dim CodeHandle, PacketHandle As Runtime.InteropServices.GCHandle

        'The packet header consists:
        '4 bytes position
        '4 bytes length un-compressed 
        'Also throw in the packet header so that the compressed data stream does not (THIS IS AND OPTION)
        'need to be copied.

        'Figure out how many bytes we need to uncompress.
        LengthCompressed = Packet.Length
        'Get the header
        Position = BitConverter.ToInt32(Packet, HeaderLength + 0)
        LengthCompressed = BitConverter.ToInt32(Packet, HeaderLength + 4)

        If Not FitsInBuffer(Buffer, Position, LengthCompressed) Then Exit Sub

        CodeHandle = Runtime.InteropServices.GCHandle.Alloc(Buffer, Runtime.InteropServices.GCHandleType.Pinned)
        PacketHandle = Runtime.InteropServices.GCHandle.Alloc(Packet, Runtime.InteropServices.GCHandleType.Pinned)

        Res = UncompressFromFixedOutput( _
            Runtime.InteropServices.Marshal.UnsafeAddrOfPinnedArrayElement(Buffer, Position), _
            LengthCompressed, _
            Runtime.InteropServices.Marshal.UnsafeAddrOfPinnedArrayElement(Packet, HeaderLength + 8), _
            Packet.Length - 8 - HeaderLength)

        CodeHandle.Free()
        PacketHandle.Free()
    End Sub

    Public Shared Sub DecompressToBuffer(ByVal Packet() As Byte, ByVal Buffer() As Byte, ByVal HeaderLength As Int32, ByRef StartPoint As Int32, ByRef Length As Int32)
        'Given a multipart packet, uncompress it into the given output buffer and
        'SAVE the starting point and length of the uncompressed data
        'note that the uncompressed data replaces "Length" bytes of the buffer, starting at
        '"StartPoint",
        'the uncompressed buffer should have all of the packets for this data
        'this is just another functional component of the first function
        'The byte array holding Packet should be at least LengthCompressed long with the
        'uncompressed data (Actually at least LengthCompressed, assume the packet size if buffer space)

        'Buffer MUST be at least as big as the largest packet; otherwise this will cause a lot of memory issues.

        Dim LengthCompressed, Position, Res As Int32
        Dim CodeHandle, PacketHandle As Runtime.InteropServices.GCHandle

        'The packet header consists:
        '4 bytes position
        '4 bytes length un-compressed 
        'Also throw in the packet header so that the compressed data stream does not (THIS IS AND OPTION)
        'need to be copied.

        'Figure out how many bytes we need to uncompress.
        LengthCompressed = Packet.Length
        'Get the header
        Position = BitConverter.ToInt32(Packet, HeaderLength + 0)
        LengthCompressed = BitConverter.ToInt32(Packet, HeaderLength + 4)

        If (LengthCompressed = 0) Then Exit Sub
        If Not FitsInBuffer(Buffer, Position, LengthCompressed) Then Exit Sub

        CodeHandle = Runtime.InteropServices.GCHandle.Alloc(Buffer, Runtime.InteropServices.GCHandleType.Pinned)
        PacketHandle = Runtime.InteropServices.GCHandle.Alloc(Packet, Runtime.InteropServices.GCHandleType.Pinned)

        Res = UncompressFromFixedOutput( _
            Runtime.InteropServices.Marshal.UnsafeAddrOfPinnedArrayElement(Buffer, Position), _
            LengthCompressed, _
            Runtime.InteropServices.Marshal.UnsafeAddrOfPinnedArrayElement(Packet, HeaderLength + 8), _
            Packet.Length - 8 - HeaderLength)

        CodeHandle.Free()
        PacketHandle.Free()
        StartPoint = Position
        Length = LengthCompressed
    End Sub

    Private Shared Function FitsInBuffer(ByVal Buffer() As Byte, ByVal Position As Int32, ByVal Length As Int32) As Boolean
        'Checks that Length bytes starting at Position lie within Buffer.
        If Buffer Is Nothing OrElse Position < 0 OrElse Length < 0 Then Return False
        Return Position <= Buffer.Length - Length
    End Function

    Public Shared Function CompressByteArray(ByRef Data() As Byte, ByVal CompressionLevel As Int16) As Integer
        'Compress the given byte array to an array, returning the number of bytes it shrunk the data by
        Return CompressByteArray(Data, CompressionLevel, 0, Data.Length)
    End Function

    Public Shared Function CompressByteArray(ByRef Data() As Byte, ByVal CompressionLevel As Int16, ByVal Offset As Integer, ByVal Length As Integer) As Integer
        'Compress the given byte array to an array, returning the number of bytes it shrunk the data by
        Dim CompressedLength As Int32
        Dim CompressedBuffer() As Byte
        Dim CompressedBufferHandle, CodeHandle As Runtime.InteropServices.GCHandle

        'Get the length of data to uncompress
        CompressedLength = Length

        'Create a large enough buffer to hold the compressed info as per the specs of compressbound (small allocations)
        CompressedLength = CompressedLength + CInt(CompressedLength * 0.01) + 12 'see deflate.c for further info
        ReDim CompressedBuffer(CompressedLength)

        CompressedBufferHandle = Runtime.InteropServices.GCHandle.Alloc(CompressedBuffer, Runtime.InteropServices.GCHandleType.Pinned)
        CodeHandle = Runtime.InteropServices.GCHandle.Alloc(Data, Runtime.InteropServices.GCHandleType.Pinned)

        'Compress the data
        Dim res As Int32
        res = compress2(Runtime.InteropServices.Marshal.UnsafeAddrOfPinnedArrayElement(CompressedBuffer, 0), CompressedLength, Runtime.InteropServices.Marshal.UnsafeAddrOfPinnedArrayElement(Data, Offset), Length, CompressionLevel)
        CompressedBufferHandle.Free()
        CodeHandle.Free()

        'De allocate the Compressed buffer and create a new buffer
        'that is of the size the compressed data took up.
        ReDim Data(CompressedLength - 1)
        Array.Copy(CompressedBuffer, 0, Data, 0, CompressedLength)

        CompressByteArray = res
    End Function

    Public Shared Function DecompressByteArray(ByRef Data() As Byte, ByVal OriginalSize As Integer) As Integer
        'Expects the data array to be exactly the correct size
        Return DecompressByteArray(Data, OriginalSize, 0)
    End Function

    Public Shared Function DecompressByteArray(ByRef Data() As Byte, ByVal OriginalSize As Integer, _
                                               ByVal Offset As Integer) As Integer
        'Expects the data array to be exactly the correct size
        Dim OutputBuffer(OriginalSize - 1) As Byte
        Dim CodeHandle, OutputBufferHandle As Runtime.InteropServices.GCHandle
        OutputBufferHandle = Runtime.InteropServices.GCHandle.Alloc(OutputBuffer, Runtime.InteropServices.GCHandleType.Pinned)
        CodeHandle = Runtime.InteropServices.GCHandle.Alloc(Data, Runtime.InteropServices.GCHandleType.Pinned)

        Dim res As Int32
        res = uncompress(Runtime.InteropServices.Marshal.UnsafeAddrOfPinnedArrayElement(OutputBuffer, 0), _
                   OriginalSize, Runtime.InteropServices.Marshal.UnsafeAddrOfPinnedArrayElement(Data, _
                   Offset), Data.Length - Offset)

        OutputBufferHandle.Free()
        CodeHandle.Free()

        Data = OutputBuffer

        Return res
    End Function
End Class

End Namespace
