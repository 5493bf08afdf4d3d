Imports System.IO
Imports System.Configuration
Imports System.Reflection
Imports System.Windows.Forms

''' <summary>
''' Class used for playing sounds found as resources in the assembly
''' </summary>
Public Class Sound
    ''' <summary>
    ''' These values match the winmm PlaySound flags; SND_RESOURCE already includes the
    ''' SND_MEMORY bit (&amp;H4).
    ''' </summary>
    Public Const SND_SYNC As Integer = &H0
    Public Const SND_ASYNC As Integer = &H1
    Public Const SND_MEMORY As Integer = &H4
    Public Const SND_ALIAS As Integer = &H10000
    Public Const SND_NODEFAULT As Integer = &H2
    Public Const SND_FILENAME As Integer = &H20000
    Public Const SND_RESOURCE As Integer = &H40004

    ' The wave image that is playing now
    Private Shared _Playing As Runtime.InteropServices.GCHandle

    ' Sound player
    <System.Runtime.InteropServices.DllImport("winmm.dll", _
       EntryPoint:="PlaySound", CharSet:=Runtime.InteropServices.CharSet.Auto, _
       SetLastError:=True)> _
    Public Shared Overloads Function PlaySound(<Runtime.InteropServices.MarshalAs( _
        Runtime.InteropServices.UnmanagedType.VBByRefStr)> ByRef name As String, _
        ByVal hmod As Integer, ByVal flags As Integer) As Integer
    End Function

    ''' <summary>
    ''' This byte-array overload is the one used with SND_MEMORY, where the buffer holds a whole
    ''' wave image instead of a name.
    ''' </summary>
    <System.Runtime.InteropServices.DllImport("winmm.dll", _
       EntryPoint:="PlaySound", CharSet:=Runtime.InteropServices.CharSet.Auto, _
       SetLastError:=True)> _
    Public Shared Overloads Function PlaySound(ByVal name() As Byte, ByVal hmod As Integer, _
    ByVal flags As Integer) As Integer
    End Function

    ''' <summary>
    ''' Plays only when the PlaySounds app setting is exactly "1"; a resource name not found
    ''' under "Asteroids_Net." is ignored silently.
    ''' </summary>
    Public Shared Sub PlayWaveResource(ByVal WaveResourceName As String)
        If ConfigurationSettings.AppSettings("PlaySounds") = "1" Then
            Dim streamFromResource As Stream = Assembly.GetExecutingAssembly.GetManifestResourceStream("Asteroids_Net." & WaveResourceName)
            If streamFromResource Is Nothing Then Exit Sub
            Dim SoundAsBytes(CInt(streamFromResource.Length)) As Byte
            streamFromResource.Read(SoundAsBytes, 0, CInt(streamFromResource.Length))
            ' SND_MEMORY + SND_ASYNC (&H5) plays the bytes as a wave image and returns before
            ' playback ends, so they stay pinned until the next sound replaces this one.
            Dim Pinned As Runtime.InteropServices.GCHandle = Runtime.InteropServices.GCHandle.Alloc(SoundAsBytes, Runtime.InteropServices.GCHandleType.Pinned)
            PlaySound(SoundAsBytes, Nothing, SND_MEMORY + SND_ASYNC)
            If _Playing.IsAllocated Then _Playing.Free()
            _Playing = Pinned
        End If
    End Sub
End Class
