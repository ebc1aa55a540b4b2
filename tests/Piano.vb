Imports System.Reflection

''' <summary>
''' Opens Form1 as the program does and raises on its controls the events that a user raises.
''' What the program sends to the MIDI output is read from the MIDI_OUT file of stubs/winmm.c.
''' </summary>
Module Piano

    Public ReadOnly MidiOut As String = IO.Path.Combine(IO.Path.GetTempPath(), "AcordesMusicais.Tests." & Process.GetCurrentProcess().Id & ".midi")
    Public ReadOnly LeftButton As New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0)
    Private Const Hidden As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Instance
    Private Declare Function XOpenDisplay Lib "libX11.so.6" (name As IntPtr) As IntPtr
    Private Declare Function XDefaultRootWindow Lib "libX11.so.6" (display As IntPtr) As IntPtr
    Private Declare Function XWarpPointer Lib "libX11.so.6" (display As IntPtr, source As IntPtr, destination As IntPtr, sourceX As Integer, sourceY As Integer, sourceWidth As UInteger, sourceHeight As UInteger, x As Integer, y As Integer) As Integer
    Private Declare Function XCloseDisplay Lib "libX11.so.6" (display As IntPtr) As Integer

    Function Open(Optional culture As String = "") As Form1
        Environment.SetEnvironmentVariable("MIDI_OUT", MidiOut)
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo(culture)
        Dim form As New Form1
        form.Show()
        Application.DoEvents()
        Return form
    End Function

    ''' <summary>A private field of Form1; a WithEvents field is named with a leading underscore.</summary>
    Function Field(Of T)(form As Form1, name As String) As T
        Return CType(GetType(Form1).GetField(name, Hidden).GetValue(form), T)
    End Function

    Function Key(form As Form1, index As Integer) As Label
        Return Field(Of Label())(form, "lblTeclas")(index)
    End Function

    Sub Raise(control As Control, onEvent As String, e As EventArgs)
        GetType(Control).GetMethod(onEvent, Hidden).Invoke(control, {e})
    End Sub

    ''' <summary>
    ''' Moves the pointer as a mouse does, through the X server alone (setting Cursor.Position makes
    ''' Mono raise a MouseMove of its own besides the server's).
    ''' </summary>
    Sub MovePointer(control As Control, x As Integer, y As Integer)
        Dim display As IntPtr = XOpenDisplay(IntPtr.Zero)
        Dim target As Point = control.PointToScreen(New Point(x, y))
        XWarpPointer(display, IntPtr.Zero, XDefaultRootWindow(display), 0, 0, 0, 0, target.X, target.Y)
        XCloseDisplay(display)
    End Sub

    ''' <summary>Lets the program handle, for a second, the X events that reach it.</summary>
    Sub Pump()
        Dim until As Date = Date.Now.AddSeconds(1)
        Do
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Loop While Date.Now < until
    End Sub

    ''' <summary>The MIDI messages sent while the action runs.</summary>
    Function Sent(action As Action) As String()
        Dim before As Integer = If(IO.File.Exists(MidiOut), IO.File.ReadAllLines(MidiOut).Length, 0)
        action()
        Return IO.File.ReadAllLines(MidiOut).Skip(before).ToArray()
    End Function

    Function Press(form As Form1, index As Integer) As String()
        Return Sent(Sub() Raise(Key(form, index), "OnMouseDown", LeftButton))
    End Function

    Function Release(form As Form1, index As Integer) As String()
        Return Sent(Sub() Raise(Key(form, index), "OnMouseUp", LeftButton))
    End Function

End Module
