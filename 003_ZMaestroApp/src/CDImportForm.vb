Imports System.Runtime.InteropServices
Imports Microsoft.Win32.SafeHandles
Imports ZMaestro.Codecs

''' <summary>
''' Chooses a track of an audio CD. The CD drives are listed from the machine's drives; a track is
''' read from the drive as raw CD audio (44.1 kHz, 16-bit stereo).
''' </summary>
Public Class CDImportForm

    Private _tracks As New List(Of CDTrack)

    ''' <summary>
    ''' The number of the chosen track on its CD.
    ''' </summary>
    Public ReadOnly Property TrackNumber() As Integer
        Get
            Return _tracks(lstTracks.SelectedIndex).Number
        End Get
    End Property

    ''' <summary>
    ''' Opens the chosen track for reading.
    ''' </summary>
    Public Function GetAudioStream() As AudioStream
        Return New CDTrackStream(CStr(cboDrive.SelectedItem), _tracks(lstTracks.SelectedIndex))
    End Function

    Private Sub CDImportForm_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        If Not Visible Then Exit Sub
        cboDrive.Items.Clear()
        For Each d In IO.DriveInfo.GetDrives()
            If d.DriveType = IO.DriveType.CDRom Then cboDrive.Items.Add(d.Name)
        Next
        If cboDrive.Items.Count > 0 Then
            cboDrive.SelectedIndex = 0
        Else
            lstTracks.Items.Clear()
            lblStatus.Text = "No CD drive was found."
            btnOK.Enabled = False
        End If
    End Sub

    Private Sub cboDrive_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboDrive.SelectedIndexChanged
        lstTracks.Items.Clear()
        _tracks.Clear()
        Try
            _tracks.AddRange(CDTrackStream.ReadTracks(CStr(cboDrive.SelectedItem)))
            For Each t In _tracks
                lstTracks.Items.Add(String.Format("Track {0}  ({1}:{2:00})", t.Number, t.Sectors \ 75 \ 60, t.Sectors \ 75 Mod 60))
            Next
            lblStatus.Text = If(_tracks.Count = 0, "The CD has no audio tracks.", "")
        Catch ex As Exception
            lblStatus.Text = "Insert an audio CD. " & ex.Message
        End Try
        If lstTracks.Items.Count > 0 Then lstTracks.SelectedIndex = 0
        btnOK.Enabled = lstTracks.Items.Count > 0
    End Sub

    Private Sub btnRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRefresh.Click
        CDImportForm_VisibleChanged(Me, EventArgs.Empty)
    End Sub

    Private Class CDTrack
        Public Number As Integer
        Public StartSector As Integer
        Public Sectors As Integer
    End Class

    ''' <summary>
    ''' Raw audio of one CD track, read sector by sector from the drive device.
    ''' </summary>
    Private Class CDTrackStream
        Inherits AudioStream

        Private Const SectorSize As Integer = 2352
        Private Const SectorsPerRead As Integer = 20
        Private Const IOCTL_CDROM_READ_TOC As Integer = &H24000
        Private Const IOCTL_CDROM_RAW_READ As Integer = &H2403E

        <DllImport("kernel32.dll", SetLastError:=True, CharSet:=CharSet.Unicode)> _
        Private Shared Function CreateFile(ByVal fileName As String, ByVal access As UInteger, ByVal share As UInteger, ByVal security As IntPtr, ByVal creation As UInteger, ByVal flags As UInteger, ByVal template As IntPtr) As SafeFileHandle
        End Function

        <DllImport("kernel32.dll", SetLastError:=True)> _
        Private Shared Function DeviceIoControl(ByVal device As SafeFileHandle, ByVal code As Integer, ByVal inBuffer As Byte(), ByVal inSize As Integer, ByVal outBuffer As Byte(), ByVal outSize As Integer, ByRef returned As Integer, ByVal overlapped As IntPtr) As Boolean
        End Function

        Private ReadOnly _device As SafeFileHandle
        Private ReadOnly _track As CDTrack
        Private ReadOnly _buffer(SectorsPerRead * SectorSize - 1) As Byte
        Private _bufferStart, _bufferLength As Integer
        Private _position As Long

        Public Sub New(ByVal drive As String, ByVal track As CDTrack)
            _device = OpenDrive(drive)
            _track = track
        End Sub

        ''' <summary>
        ''' Opens a drive given as "D:\" as the device \\.\D:.
        ''' </summary>
        Private Shared Function OpenDrive(ByVal drive As String) As SafeFileHandle
            Const GENERIC_READ As UInteger = &H80000000UI, FILE_SHARE_READ_WRITE As UInteger = 3, OPEN_EXISTING As UInteger = 3
            Dim h = CreateFile("\\.\" & drive.TrimEnd("\"c), GENERIC_READ, FILE_SHARE_READ_WRITE, IntPtr.Zero, OPEN_EXISTING, 0, IntPtr.Zero)
            If h.IsInvalid Then Throw New IO.IOException("The drive " & drive & " could not be opened.", New ComponentModel.Win32Exception())
            Return h
        End Function

        ''' <summary>
        ''' The audio tracks in the CD's table of contents (CDROM_TOC: a 4-byte header, then 8 bytes a
        ''' track, the lead-out last). Data tracks are left out.
        ''' </summary>
        Public Shared Function ReadTracks(ByVal drive As String) As List(Of CDTrack)
            Dim result As New List(Of CDTrack)
            Using h = OpenDrive(drive)
                Dim toc(803) As Byte
                If Not DeviceIoControl(h, IOCTL_CDROM_READ_TOC, Nothing, 0, toc, toc.Length, 0, IntPtr.Zero) Then
                    Throw New IO.IOException("The CD could not be read.", New ComponentModel.Win32Exception())
                End If
                For i As Integer = 0 To toc(3) - toc(2)
                    Dim entry As Integer = 4 + i * 8
                    ' Bit 2 of the control nibble marks a data track.
                    If (toc(entry + 1) And 4) = 0 Then
                        Dim start As Integer = MsfToSector(toc, entry + 4)
                        result.Add(New CDTrack With {.Number = toc(entry + 2), .StartSector = start, .Sectors = MsfToSector(toc, entry + 12) - start})
                    End If
                Next
            End Using
            Return result
        End Function

        ''' <summary>
        ''' Minutes, seconds and frames (75 a second) to a sector number; the first 2 seconds are
        ''' the lead-in.
        ''' </summary>
        Private Shared Function MsfToSector(ByVal toc As Byte(), ByVal address As Integer) As Integer
            Return (toc(address + 1) * 60 + toc(address + 2)) * 75 + toc(address + 3) - 150
        End Function

        Public Overrides ReadOnly Property Format() As WaveFormat
            Get
                Return New WaveFormat(44100, 16, 2)
            End Get
        End Property

        Public Overrides ReadOnly Property Length() As Long
            Get
                Return CLng(_track.Sectors) * SectorSize
            End Get
        End Property

        Public Overrides Property Position() As Long
            Get
                Return _position
            End Get
            Set(ByVal value As Long)
                Throw New NotSupportedException()
            End Set
        End Property

        Public Overrides Function Read(ByVal buffer() As Byte, ByVal offset As Integer, ByVal count As Integer) As Integer
            If _position >= Length Then Return 0
            If _position >= _bufferStart + _bufferLength Then FillBuffer()
            Dim n As Integer = CInt(Math.Min(count, _bufferStart + _bufferLength - _position))
            Array.Copy(_buffer, CInt(_position - _bufferStart), buffer, offset, n)
            _position += n
            Return n
        End Function

        ''' <summary>
        ''' Reads the next sectors (RAW_READ_INFO: disk offset in 2048-byte units, sector count,
        ''' track mode 2 for CD audio).
        ''' </summary>
        Private Sub FillBuffer()
            Dim sector As Integer = CInt(_position \ SectorSize)
            Dim count As Integer = Math.Min(SectorsPerRead, _track.Sectors - sector)
            Dim info(15) As Byte
            BitConverter.GetBytes(CLng(_track.StartSector + sector) * 2048).CopyTo(info, 0)
            BitConverter.GetBytes(count).CopyTo(info, 8)
            BitConverter.GetBytes(2).CopyTo(info, 12)
            If Not DeviceIoControl(_device, IOCTL_CDROM_RAW_READ, info, info.Length, _buffer, count * SectorSize, 0, IntPtr.Zero) Then
                Throw New IO.IOException("The CD could not be read.", New ComponentModel.Win32Exception())
            End If
            _bufferStart = sector * SectorSize
            _bufferLength = count * SectorSize
        End Sub

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then _device.Dispose()
            MyBase.Dispose(disposing)
        End Sub
    End Class

End Class
