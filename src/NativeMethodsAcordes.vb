Imports System.Security, System.Runtime.InteropServices

<SuppressUnmanagedCodeSecurity()>
Friend NotInheritable Class NativeMethodsAcordes

    ''' <summary>
    ''' Device ID -1 opens the MIDI mapper instead of a specific output device.
    ''' </summary>
    Public Const MIDI_MAPPER As Integer = -1

    ' Structure
    <StructLayout(LayoutKind.Auto)>
    Public Structure MidiMsg
        Dim Note As Byte
        Dim Volume As Byte
        Dim bOct As Byte
    End Structure

    Public Const CALLBACK_NULL As Integer = &H0

    ' MidiMessage

    Public Const KeyOn As Integer = &H90
    Public Const KeyOff As Integer = &H80
    ''' <summary>
    ''' This is the program change status. Its low nibble selects the channel, so &amp;HC0 targets
    ''' the first channel.
    ''' </summary>
    Public Const Instruments As Integer = &HC0
    Public Const InstrumentsChords As Integer = &HC0

    ' OUT
    <DllImport("winmm.dll", EntryPoint:="midiOutOpen")>
    Public Shared Function midiOutOpen(
        ByRef lphMidiOut As IntPtr, ByVal uDeviceID As Integer,
        ByVal dwCallback As IntPtr, ByVal dwInstance As IntPtr,
        ByVal dwFlags As UInt32) As UInt32
    End Function

    ''' <summary>
    ''' The message packs the status byte low, then the note, then the velocity. For example,
    ''' &amp;H90 with note 60 and velocity 100 gives &amp;H643C90.
    ''' </summary>
    <DllImport("winmm.dll", EntryPoint:="midiOutShortMsg")>
    Public Shared Function midiOutShortMsg(ByVal hMidiOut As IntPtr, ByVal dwMsg As Integer) As UInt32
    End Function

    ''' <summary>
    ''' The handle from midiOutOpen is invalid after this call.
    ''' </summary>
    <DllImport("winmm.dll", EntryPoint:="midiOutClose")>
    Public Shared Function midiOutClose(ByVal hMidiOut As IntPtr) As Integer
    End Function

    <DllImport("user32.dll", CharSet:=CharSet.Auto, CallingConvention:=CallingConvention.StdCall)>
    Friend Shared Sub mouse_event(ByVal dwFlags As UInteger, ByVal dx As UInteger, ByVal dy As UInteger, ByVal dwData As UInteger, ByVal dwExtraInfo As IntPtr)
    End Sub

    Private Sub New()
    End Sub

    ''' <summary>
    ''' Values are bit flags and can be combined with Or.
    ''' </summary>
    <Flags>
    Public Enum MouseEventFlags As UInteger
        MOUSEEVENTF_ABSOLUTE = &H8000
        MOUSEEVENTF_LEFTDOWN = &H2
        MOUSEEVENTF_LEFTUP = &H4
        MOUSEEVENTF_MIDDLEDOWN = &H20
        MOUSEEVENTF_MIDDLEUP = &H40
        MOUSEEVENTF_MOVE = &H1
        MOUSEEVENTF_RIGHTDOWN = &H8
        MOUSEEVENTF_RIGHTUP = &H10
        MOUSEEVENTF_XDOWN = &H80
        MOUSEEVENTF_XUP = &H100
        MOUSEEVENTF_WHEEL = &H800
        MOUSEEVENTF_HWHEEL = &H1000
    End Enum

End Class
