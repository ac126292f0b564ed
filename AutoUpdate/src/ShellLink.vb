Imports System.IO
Imports System.Text

''' <summary>
''' A Windows shortcut (.lnk) in the Shell Link binary format, read and written in managed code.
''' ExecuteFile is the target path kept in the link's LinkInfo; Save writes the link back to the
''' same file, pointing at ExecuteFile.
''' </summary>
Public Class ShellLink
    Private Const HeaderSize As Integer = &H4C
    Private Const HasLinkTargetIDList As Integer = &H1
    Private Const HasLinkInfo As Integer = &H2
    Private Const HasRelativePath As Integer = &H8
    Private Const IsUnicode As Integer = &H80
    ''' <summary>
    ''' What Save leaves out, since it may still name the old target: the ID list, the relative
    ''' path, and the flags of ForceNoLinkInfo and of the extra data blocks (HasExpString,
    ''' HasDarwinID, HasExpIcon, RunWithShimLayer, EnableTargetMetadata).
    ''' </summary>
    Private Const DroppedFlags As Integer = HasLinkTargetIDList Or HasRelativePath Or &H100 Or &H200 Or &H1000 Or &H4000 Or &H20000 Or &H80000

    Private lnkPath As String
    Private header() As Byte
    ''' <summary>
    ''' The name, working folder, arguments and icon location, as they stand in the file.
    ''' </summary>
    Private stringData As New MemoryStream

    Public Property ExecuteFile As String = String.Empty

    Public Sub New(ByVal lnkPath As String)
        Me.lnkPath = lnkPath
        Dim data() As Byte = File.ReadAllBytes(lnkPath)
        header = data.Take(HeaderSize).ToArray()
        Dim flags As Integer = BitConverter.ToInt32(data, 20)
        Dim pos As Integer = HeaderSize
        If (flags And HasLinkTargetIDList) <> 0 Then pos += 2 + BitConverter.ToUInt16(data, pos)
        If (flags And HasLinkInfo) <> 0 Then
            ExecuteFile = ReadTarget(data, pos)
            pos += BitConverter.ToInt32(data, pos)
        End If
        ' StringData: each string is a character count followed by its characters, in this order.
        For Each f As Integer In {&H4, HasRelativePath, &H10, &H20, &H40}
            If (flags And f) <> 0 Then
                Dim size As Integer = 2 + BitConverter.ToUInt16(data, pos) * If((flags And IsUnicode) <> 0, 2, 1)
                If f <> HasRelativePath Then stringData.Write(data, pos, size)
                pos += size
            End If
        Next
    End Sub

    ''' <summary>
    ''' The local base path and common path suffix of a LinkInfo, in Unicode where it has them.
    ''' </summary>
    Private Shared Function ReadTarget(ByVal d() As Byte, ByVal p As Integer) As String
        If (BitConverter.ToInt32(d, p + 8) And 1) = 0 Then Return String.Empty
        If BitConverter.ToInt32(d, p + 4) >= &H24 Then
            Return ReadString(d, p + BitConverter.ToInt32(d, p + 28), Encoding.Unicode) & ReadString(d, p + BitConverter.ToInt32(d, p + 32), Encoding.Unicode)
        End If
        Return ReadString(d, p + BitConverter.ToInt32(d, p + 16), Encoding.Default) & ReadString(d, p + BitConverter.ToInt32(d, p + 24), Encoding.Default)
    End Function

    Private Shared Function ReadString(ByVal d() As Byte, ByVal p As Integer, ByVal enc As Encoding) As String
        Dim width As Integer = If(enc Is Encoding.Unicode, 2, 1)
        Dim e As Integer = p
        While d(e) <> 0 OrElse d(e + width - 1) <> 0
            e += width
        End While
        Return enc.GetString(d, p, e - p)
    End Function

    ''' <summary>
    ''' A LinkInfo of a local path on a fixed drive, in ANSI and in Unicode.
    ''' </summary>
    Private Shared Function BuildLinkInfo(ByVal target As String) As Byte()
        Dim ansi() As Byte = Encoding.Default.GetBytes(target & vbNullChar)
        Dim uni() As Byte = Encoding.Unicode.GetBytes(target & vbNullChar)
        ' VolumeID: its size, DRIVE_FIXED, serial 0, then an empty label at offset &H10.
        Dim volume() As Byte = {&H11, 0, 0, 0, 3, 0, 0, 0, 0, 0, 0, 0, &H10, 0, 0, 0, 0}
        Dim basePath As Integer = &H24 + volume.Length
        Dim suffix As Integer = basePath + ansi.Length
        Dim baseUni As Integer = suffix + 1
        Dim suffixUni As Integer = baseUni + uni.Length
        Using ms As New MemoryStream, w As New BinaryWriter(ms)
            For Each v As Integer In {suffixUni + 2, &H24, 1, &H24, basePath, 0, suffix, baseUni, suffixUni}
                w.Write(v)
            Next
            w.Write(volume)
            w.Write(ansi)
            w.Write(CByte(0))
            w.Write(uni)
            w.Write(CShort(0))
            w.Flush()
            Return ms.ToArray()
        End Using
    End Function

    ''' <summary>
    ''' Writes the header, a LinkInfo for ExecuteFile, the kept strings and the terminal block.
    ''' </summary>
    Public Sub Save()
        Dim flags As Integer = (BitConverter.ToInt32(header, 20) And Not DroppedFlags) Or HasLinkInfo
        Using ms As New MemoryStream
            ms.Write(header, 0, 20)
            ms.Write(BitConverter.GetBytes(flags), 0, 4)
            ms.Write(header, 24, HeaderSize - 24)
            Dim info() As Byte = BuildLinkInfo(ExecuteFile)
            ms.Write(info, 0, info.Length)
            stringData.WriteTo(ms)
            ms.Write(New Byte(3) {}, 0, 4)
            File.WriteAllBytes(lnkPath, ms.ToArray())
        End Using
    End Sub
End Class
