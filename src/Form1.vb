' Builds a 61-key on-screen piano inside a scrolling panel when the form loads, together with
' octave selectors, an instrument list, a chord list and note-spelling buttons, and plays it
' through one MIDI output handle opened at load. Pressing a key reads state left by the other
' controls (Octave, Instrument1InMemory and ChordsName), sends a program change, and then plays
' either the key alone or the keys of the chosen chord, which are built into Intervalos. Releasing
' the key sends note-offs for the same indices, read back from Intervalos as it was filled on
' press, so a release depends on the press before it. A key's index in lblTeclas is also its
' semitone position before the octave shift, which is why chord intervals are plain additions to
' the pressed index.
Imports System.Runtime.InteropServices

Public Class Form1
    ''' <summary>
    ''' Slot 0 is never filled. Keys live at indices 1 to 61, so index 1 is the lowest C and each
    ''' index is one semitone above the one before, matching the 1-based note-name tables below.
    ''' </summary>
    Dim lblTeclas(61) As Label
    'Matrizes
    Dim numKeysBlack() As Integer = {2, 4, 7, 9, 11, 14, 16, 19, 21, 23, 26, 28, 31, 33, 35, 38, 40, 43, 45, 47, 50, 52, 55, 57, 59}
    ''' <summary>
    ''' Together with numKeysBlack this splits indices 1 to 61 into 36 white and 25 black keys in
    ''' the piano pattern: in each group of 12 starting at 1, positions 2, 4, 7, 9 and 11 are black,
    ''' so 1 and 13 are both C.
    ''' </summary>
    Dim numKeysWhite() As Integer = {1, 3, 5, 6, 8, 10, 12, 13, 15, 17, 18, 20, 22, 24, 25, 27, 29, 30, 32, 34, 36, 37, 39, 41, 42, 44, 46, 48, 49, 51, 53, 54, 56, 58, 60, 61}
    'MIDI Manipulations
    Dim hMidiOut As IntPtr
    ''' <summary>
    ''' intMsg is a scratch value for the packed short MIDI message. PlayMusicalNote, OffMusicalNote
    ''' and ChangeInstrument each overwrite it right before sending, so nothing carries over between
    ''' calls. hMidiOut, filled by midiOutOpen in the Load handler, is the handle every send uses.
    ''' </summary>
    Dim intMsg, intMsgChords As Integer
    Dim Msg As NativeMethodsAcordes.MidiMsg 'Esta estrutura(Msg) é para usar apenas com a MidiOutLongMsg function , mas devemos ter em conta o limite das 1K lists
    ''' <summary>
    ''' Velocity for every note-on; 127 is the top of the 7-bit MIDI data range.
    ''' </summary>
    Dim VolumeKey As Byte = 127
    ''' <summary>
    ''' Program number 0 to 127 parsed from the instrument list. It is sent again as a program
    ''' change on each key press and inside each PlayMusicalNote call.
    ''' </summary>
    Private Instrument1InMemory As Integer
    'Teclas Octaves
    Dim Octave As Byte = 1
    Dim Note As Byte
    Dim lblInstruments(127) As Label
    ''' <summary>
    ''' Slots 1 to 5 hold the octave labels and slot 0 stays Nothing, so Array.IndexOf on a clicked
    ''' label returns the octave number directly.
    ''' </summary>
    Dim lblOctave(5) As Label
    ''' <summary>
    ''' These four info labels are created hidden. The combo handlers write the chosen item text and
    ''' number into them.
    ''' </summary>
    Dim LblcomboInfo As New Label
    Dim LblInstrumInfo As New Label
    Dim LblcomboChordInfo As New Label
    Dim LblChordInfo As New Label
    ''' <summary>
    ''' Last instrument text that exactly matched a list item. The key handlers of the box put it
    ''' back after any typing. It starts as Nothing, which Visual Basic compares equal to an empty
    ''' string.
    ''' </summary>
    Private StrSoloInstrument As String 'Combobox variável
    Private StrInstrument As String
    ''' <summary>
    ''' Chord counterpart of StrSoloInstrument, with the same Nothing-equals-empty behaviour before
    ''' the first choice.
    ''' </summary>
    Private StrSoloChord As String
    Private StrChord As String
    ''' <summary>
    ''' Parent of every control built at load; each Create method adds its controls here, not to the
    ''' form.
    ''' </summary>
    Private FlPanel As New Panel
    Private WithEvents ChordsComboBox As New ComboBox
    Private WithEvents SoloComboBoxInstruments As New ComboBox
    Private ChordInMemory As String
    'Estrutura de Intervalos para os Acordes
    Private Fundamental As Integer
    Private FundamentalKey As Integer
    'Escalas 
    Private TerçaMaior As Integer = Fundamental + 4
    Private TerçaMenor As Integer = Fundamental + 3
    Private QuartaMenor As Integer = Fundamental + 4
    Private QuartaJusta As Integer = Fundamental + 5
    Private QuartaMaior As Integer = Fundamental + 6
    Private QuintaMenor As Integer = Fundamental + 6
    Private QuintaJusta As Integer = Fundamental + 7
    Private QuintaMaior As Integer = Fundamental + 8
    Private SextaMenor As Integer = Fundamental + 8
    Private SextaJusta As Integer = Fundamental + 9
    Private SextaMaior As Integer = Fundamental + 10
    Private SétimaMenor As Integer = Fundamental + 10
    Private SétimaJusta As Integer = Fundamental + 11
    Private SétimaMaior As Integer = Fundamental + 12
    ''' <summary>
    ''' Column 0 of a row receives the chord name that EstruturaDosIntervalos_Mouse writes into that
    ''' same row of Intervalos. The key handlers find the row by comparing ChordsName with this
    ''' column. Each name only ever lands in its own row, so leftover names from earlier chords do
    ''' not collide.
    ''' </summary>
    Public Tonalidades(30, 1) As String
    ''' <summary>
    ''' One row per chord type: major types use rows 0 to 6 and minor types use rows 15 to 21. A
    ''' used row holds key indices in columns 0 to 4, padded with -1 where the chord has fewer
    ''' notes, and readers skip the -1 entries.
    ''' </summary>
    Private Intervalos(30, 5) As Integer 'Escala de intervalos Array
    ''' <summary>
    ''' Shared switch for the key handlers. Empty or "No Chords" means single notes, and any other
    ''' chord list item means chord mode.
    ''' </summary>
    Private ChordsName As String = ""
    Private SeteNotas() As String = {"", "DÓ", "RÉ", "MI", "FÁ", "SOL", "LÁ", "SI"}
    Private SeteNotasEN() As String = {"", "C", "D", "E", "F", "G", "A", "B"}
    ''' <summary>
    ''' Index 0 is a blank pad so that indices 1 to 12 line up with the key-label cycle, where 1 is
    ''' C. The four 12-entry tables share this layout and differ only in language and in sharp or
    ''' flat spelling of the black keys.
    ''' </summary>
    Private DozeNotasComSustenidos() As String = {"", "DÓ", "#DÓ", "RÉ", "#RÉ", "MI", "FÁ", "#FÁ", "SOL", "#SOL", "LÁ", "#LÁ", "SI"}
    Private DozeNotasComBemóis() As String = {"", "DÓ", "bRÉ", "RÉ", "bMI", "MI", "FÁ", "bSOL", "SOL", "bLÁ", "LÁ", "bSI", "SI"}
    Private DozeNotasComSustenidosEN() As String = {"", "C", "#C", "D", "#D", "E", "F", "#F", "G", "#G", "A", "#A", "B"}
    Private DozeNotasComBemóisEN() As String = {"", "C", "bD", "D", "bE", "E", "F", "bG", "G", "bA", "A", "bB", "B"}
    ''' <summary>
    ''' Culture name read once at construction; the Load handler uses it only to pick the starting
    ''' spelling.
    ''' </summary>
    Private Lingúa As String = Globalization.CultureInfo.CurrentCulture.ToString
    Private WithEvents btnOpçãoSusEN As New Button
    Private WithEvents btnOpçãoBemEN As New Button
    Private WithEvents btnOpçãoSusPT As New Button
    Private WithEvents btnOpçãoBemPT As New Button
    Private WithEvents btnCode As New Button
    Private InfoOctavas As New Label
    Private LblAcordesInfo As New Label
    Private LblInstInfo As New Label
    ''' <summary>
    ''' Plays three roles: chord-name readout after a key press, drag coordinates from the MouseMove
    ''' handler, and code viewer from the Code button. A double click puts it back into the readout
    ''' layout.
    ''' </summary>
    Private WithEvents txtInfoChords As New TextBox With {.BackColor = Color.Black, _
                                                          .ForeColor = Color.LightGoldenrodYellow}
    Dim Revision As String = "Version 1.0.0"
    ''' <summary>
    ''' Window title suffix built from the assembly name without extension and Revision; the
    ''' spelling functions prefix it with a fixed caption.
    ''' </summary>
    Private ApplicationTitle As String = System.IO.Path.GetFileNameWithoutExtension(My.Application.Info.AssemblyName) & "   " & Revision & "  By Rui Tavares   "
    ''' <summary>
    ''' True between a key's MouseDown and MouseUp. MouseMove acts only while it is set, and
    ''' MouseLeave repaints only while it is clear.
    ''' </summary>
    Dim Isclicked As Boolean = False
    ''' <summary>
    ''' The balloon appears on txtInfoChords only after the Code button attaches it; AutoPopDelay
    ''' keeps it up for one second.
    ''' </summary>
    Private TextToolTipMsg As New ToolTip With {.IsBalloon = True, _
              .AutoPopDelay = 1000, _
              .ToolTipTitle = "Double click to RESET !...", _
              .BackColor = Color.Blue}

    ''' <summary>
    ''' Order matters. Every creator adds to FlPanel, so CreatePanel runs first. The language switch
    ''' at the end rewrites texts on labels and keys made by the earlier calls, so it must come
    ''' after them. The device is opened through the MIDI mapper with no callback, and its handle
    ''' goes into hMidiOut for all later sends. AutoSize lets the form grow to fit the panel.
    ''' </summary>
    Private Sub Acordes_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        AutoSize = True
        'Create The Panel
        CreatePanel()
        'Music KeyBoard 
        CreateMusicalKeyBoard()
        'Oitavas 1 to 5
        CreateOctaveButtons()
        'Create Combo Box Solo Instruments 
        CreateComboBoxSoloInstruments()
        'Create Combo Box Chords
        CreateComboBoxAcordes()
        'Opções de Linguás
        OpçõesDeLingua()
        'Info Text
        InfoText()
        'Dispositivos MidiOut the System 
        NativeMethodsAcordes.midiOutOpen(hMidiOut, NativeMethodsAcordes.MIDI_MAPPER, IntPtr.Zero, IntPtr.Zero, NativeMethodsAcordes.CALLBACK_NULL)

        ' Portuguese with sharps is used unless the current culture name contains "en", in any case.
        If Lingúa.ToUpper.Contains("EN") Then
            FuncMudaParaENsus()
        Else
            FuncMudaParaPTsus()
        End If

    End Sub


#Region " ->     Criação Painel    "


    ''' <summary>
    ''' AutoScroll lets controls placed past the 850-pixel visible width, such as the buttons from x
    ''' 850 to 1100, be reached by horizontal scrolling. The vertical bar is hidden because every
    ''' control fits inside the 300-pixel height.
    ''' </summary>
    Public Sub CreatePanel()
        With FlPanel
            .AutoScroll = True
            .VerticalScroll.Visible = False
            .HorizontalScroll.SmallChange = 20
            .HorizontalScroll.LargeChange = 500
            .HorizontalScroll.Minimum = 0
            .HorizontalScroll.Maximum = 8000
            .BorderStyle = BorderStyle.FixedSingle
            .Location = New Point(5, 20)
            .Size = New Point(850, 300)
            .Visible = True
            .BackColor = Color.FromArgb(10, 10, 10)
        End With
        Controls.Add(FlPanel)
    End Sub

#End Region

#Region "-> MUSIC KEYBOARD"


    ''' <summary>
    ''' Builds the key labels in index order, gives each its colour, size, position and note name,
    ''' and wires four shared mouse handlers. Those handlers work out which key fired by calling
    ''' Array.IndexOf on lblTeclas.
    ''' </summary>
    Public Sub CreateMusicalKeyBoard()
        'Music Keys KeyBoard     

        'Piano Black and White Keys
        Dim WhiteKeySize As Size = New Size(33, 200)
        Dim BlackKeySize As Size = New Size(23, 110)

        ' Both kinds of key are drawn 50 pixels above these Y values, at 80 inside the panel. They
        ' share a top edge, and the 110-pixel black keys cover the upper part of the 200-pixel
        ' white ones.
        Dim WhiteKeyLocation As Point = New Point(45, 130)
        Dim BlackKeyLocation As Point = New Point(35, 130)
        Dim strPitch As String = ""
        Dim noteIndex As Integer = 0 'note number


        'With KeyBoard 
        Dim InnerPositionADD As Integer = 0 'Posição do Black Key into the White Key 'depois adicionar 32 
        ' The loop runs 1 to 61 because lblTeclas has 62 slots and slot 0 is skipped.
        For InnerPosition = 1 To (lblTeclas.Count - 1)
            noteIndex += 1   'Iteration variable
            lblTeclas(InnerPosition) = New Label
            ' noteIndex runs 1 to 12 and then restarts, so key 13 gets the same name as key 1. The
            ' reset below comes after the label is named, which is why key 12 still receives entry
            ' 12.
            If noteIndex <= 12 Then lblTeclas(InnerPosition).Text = DozeNotasComSustenidos(noteIndex)
            lblTeclas(InnerPosition).TextAlign = ContentAlignment.BottomCenter
            If InnerPosition Mod 12 = 0 Then noteIndex = 0

            With lblTeclas(InnerPosition)
                .BorderStyle = BorderStyle.FixedSingle
                'White Keys  
                If numKeysWhite.Contains(InnerPosition) Then ' White Keys\
                    .Size = WhiteKeySize
                    .BackColor = Color.White
                    .ForeColor = Color.YellowGreen
                    .Font = New Font("Arial", 9, FontStyle.Bold)
                    .Location = New Point(WhiteKeyLocation.X + InnerPositionADD, WhiteKeyLocation.Y - 50)
                    ' The 32-pixel step is one less than the 33-pixel white width, so neighbouring
                    ' borders overlap by a pixel. Example: key 1 sits at x 45, the offset becomes
                    ' 32, black key 2 goes to 35 + 32 = 67 and spans 67 to 90, and white key 3
                    ' starts at 77, so the seam falls under the black key.
                    InnerPositionADD += 32
                    .SendToBack()
                End If
                'Black Key
                If numKeysBlack.Contains(InnerPosition) Then
                    .BackColor = Color.Black
                    .Size = BlackKeySize
                    .ForeColor = Color.YellowGreen
                    .Font = New Font("Arial", 10, FontStyle.Bold)
                    ' The offset is not advanced here, so a black key is always placed relative to
                    ' the white keys added before it.
                    .Location = New Point(BlackKeyLocation.X + InnerPositionADD, BlackKeyLocation.Y - 50)
                End If
            End With
            'Add to  Panel 
            FlPanel.Controls.Add(lblTeclas(InnerPosition))
            ' Later additions to a Controls collection draw beneath earlier ones. Without this, a
            ' black key would be hidden by the white key added just before it.
            If numKeysBlack.Contains(InnerPosition) Then lblTeclas(InnerPosition).BringToFront()

            With lblTeclas(InnerPosition)
                'Eventos  
                AddHandler .MouseDown, AddressOf lblChordsTeclas_MouseDown
                AddHandler .MouseUp, AddressOf lblChordsTeclas_MouseUp
                AddHandler .MouseMove, AddressOf lblChordsTeclas_MouseMove
                AddHandler .MouseLeave, AddressOf lblChordsTeclas_MouseLeave
            End With
        Next

        FlPanel.SendToBack()
    End Sub

    ''' <summary>
    ''' The four spelling handlers only delegate; each target function rewrites the header texts and
    ''' every key name.
    ''' </summary>
    Public Sub btnOpçãoSusPT_MouseClick(Sender As Object, e As EventArgs) Handles btnOpçãoSusPT.Click
        FuncMudaParaPTsus()
    End Sub
    Public Sub btnOpçãoSusEN_MouseClick(Sender As Object, e As EventArgs) Handles btnOpçãoSusEN.Click
        FuncMudaParaENsus()
    End Sub
    Public Sub btnOpçãoBemPT_MouseClick(Sender As Object, e As EventArgs) Handles btnOpçãoBemPT.Click
        FuncMudaParaPTBem()
    End Sub
    Public Sub btnOpçãoBemEN_MouseClick(Sender As Object, e As EventArgs) Handles btnOpçãoBemEN.Click
        FuncMudaParaENbem()
    End Sub

    ''' <summary>
    ''' Sets up the single-line readout that the key-press handler later fills with the chord's note
    ''' names. The double-click handler restores exactly this layout.
    ''' </summary>
    Private Sub InfoText()
        With txtInfoChords
            .Text = "O Seu Acorde :   "
            .Font = New Font("Arial", 12, FontStyle.Bold)
            .BorderStyle = BorderStyle.None
            .Location = New Point(20, 50)
            .Size = New Point(800, 25)
            .TextAlign = HorizontalAlignment.Left
        End With
        FlPanel.Controls.Add(txtInfoChords)
    End Sub

    ''' <summary>
    ''' Turns the readout into a multi-line viewer as tall as the panel, with a vertical scrollbar,
    ''' and shows the CodeFile resource text. The double-click handler undoes these settings.
    ''' </summary>
    Public Sub btnCode_MouseClick(Sender As Object, e As EventArgs) Handles btnCode.Click
        With txtInfoChords
            .Text = My.Resources.CodeFile
            .Font = New Font("Arial", 8, FontStyle.Bold)
            .BorderStyle = BorderStyle.None
            .ForeColor = Color.LightGoldenrodYellow
            .BackColor = Color.Black
            .AutoSize = True
            .Multiline = True
            .Size = New Size(800, FlPanel.Size.Height)
            .BringToFront()
            .ScrollBars = ScrollBars.Vertical
            ' The tooltip is attached only from here, so before the first Code click the box shows
            ' no balloon.
            TextToolTipMsg.SetToolTip(txtInfoChords, "Double click twice maybe !")
        End With
    End Sub

    ''' <summary>
    ''' Restores the Portuguese heading whatever spelling button was last used. It clears Multiline
    ''' and the scrollbar so the box goes back to one 25-pixel line at its original spot.
    ''' </summary>
    Public Sub txtInfoChords_DoubleClick(Sender As Object, e As EventArgs) Handles txtInfoChords.DoubleClick
        With txtInfoChords
            .Text = "O Seu Acorde :   "
            .Font = New Font("Arial", 12, FontStyle.Bold)
            .BorderStyle = BorderStyle.None
            .ForeColor = Color.White
            .BackColor = Color.Black
            .Location = New Point(20, 50)
            .Size = New Point(800, 25)
            .TextAlign = HorizontalAlignment.Left
            .Multiline = False
            .ScrollBars = ScrollBars.None
        End With

    End Sub

    ''' <summary>
    ''' Sends the remembered program first, then one note-on packed as a short message: status in
    ''' the low byte, note number in the second byte and velocity in the third. With note 34 and
    ''' velocity 127 the value is 127 * &amp;H10000 + 34 * &amp;H100 + KeyOn. The result is True
    ''' when midiOutShortMsg returns nonzero.
    ''' </summary>
    Public Function PlayMusicalNote(ByVal Note As Byte, _
                                    ByVal Volume As Byte, _
                                    ByVal bOct As Byte) As Boolean

        ChangeInstrument(Instrument1InMemory)
        ' The key index becomes a MIDI note number by adding 21 plus 12 per octave. Key 1 in
        ' octave 1 gives 1 + 21 + 12 = 34, and each octave step moves every key up 12 semitones.
        ' MIDI notes end at 127, so the upper keys of the higher octaves have no note to send.
        Note = Note + (21 + 12 * bOct)
        ' A skipped note also reports True and leaves intMsg untouched.
        If Note > 127 Then Return True
        intMsg = Volume * &H10000 + _
                          Note * &H100 + NativeMethodsAcordes.KeyOn
        Return (NativeMethodsAcordes.midiOutShortMsg(hMidiOut, intMsg) <> 0)
    End Function

    ''' <summary>
    ''' Applies the same note shift as PlayMusicalNote, so it must receive the key index and octave
    ''' that started the note. The velocity byte is left at zero.
    ''' </summary>
    Public Function OffMusicalNote(ByVal Note As Integer,
                                   ByVal bOct As Integer) As Boolean

        Note = Note + (21 + 12 * bOct)
        If Note > 127 Then Return True
        intMsg = Note * &H100 + NativeMethodsAcordes.KeyOff
        Return (NativeMethodsAcordes.midiOutShortMsg(hMidiOut, intMsg) <> 0)
    End Function

    ''' <summary>
    ''' Puts the program number into the second byte above the Instruments status constant; instCode
    ''' 24 gives 24 * &amp;H100 plus that status. The message has no third byte.
    ''' </summary>
    Public Function ChangeInstrument(ByVal instCode As Integer) As Boolean
        ' instCode is 000-127  

        intMsg = instCode * &H100 + NativeMethodsAcordes.Instruments
        Return (NativeMethodsAcordes.midiOutShortMsg(hMidiOut, intMsg) <> 0)
    End Function

#End Region
#Region "->  Combo Box Acordes"

    ''' <summary>
    ''' Builds the instrument list. Every item text starts with a three-digit program number that
    ''' TextChanged parses, so each item must keep that prefix. The key handlers wired at the end
    ''' stop typed text from staying in the box.
    ''' </summary>
    Public Sub CreateComboBoxSoloInstruments()

        LblInstInfo = New Label With {.BackColor = Color.BlueViolet, _
                                      .Font = New Font("Arial", 9, FontStyle.Bold), _
                                      .BorderStyle = BorderStyle.FixedSingle, _
                                      .Text = "Instrumentos", _
                                      .Location = New Point(210, 5), _
                                      .Size = New Point(295, 25), _
                                      .TextAlign = ContentAlignment.TopLeft}
        With LblcomboInfo
            .AutoSize = True
            .Location = New Point(355, 5)
            .Font = New Font("Arial", 8, FontStyle.Bold)
            .ForeColor = (Color.FromArgb(120, 120, 120))
            .BorderStyle = BorderStyle.FixedSingle
            .TextAlign = ContentAlignment.MiddleLeft
            .BackColor = Color.FromArgb(10, 10, 10)
            .Visible = False
        End With
        With LblInstrumInfo
            .AutoSize = True
            .Location = New Point(350, 10)
            .Font = New Font("Arial", 8, FontStyle.Bold)
            .ForeColor = (Color.FromArgb(120, 120, 120))
            .BorderStyle = BorderStyle.FixedSingle
            .TextAlign = ContentAlignment.MiddleLeft
            .BackColor = Color.FromArgb(10, 10, 10)
            .Visible = False
        End With
        Dim Items() As String = {"000 Acoustic grand piano", _
        "001 Bright acoustic piano", _
        "002 Electric grand piano", _
        "003 Honky-tonk piano", _
        "004 Rhodes(piano)", _
        "005 Chorused(piano)", _
        "006 Harpsichord", _
        "007 Clavinet", _
        "008 Celesta", _
        "009 Glockenspiel", _
        "010 Music(box)", _
        "011 Vibraphone", _
        "012 Marimba", _
        "013 Xylophone", _
        "014 Tubular(bells)", _
        "015 Dulcimer", _
        "016 Hammond(organ)", _
        "017 Percussive(organ)", _
        "018 Rock(organ)", _
        "019 Church(organ)", _
        "020 Reed(organ)", _
        "021 Accordion", _
        "022 Harmonica", _
        "023 Tango(accordion)", _
        "024 Acoustic guitar (nylon)", _
        "025 Acoustic(guitar(steel))", _
        "026 Electric(guitar(jazz))", _
        "027 Electric(guitar(clean))", _
        "028 Electric(guitar(muted))", _
        "029 Overdriven(guitar)", _
        "030 Distortion(guitar)", _
        "031 Guitar(harmonics)", _
        "032 Acoustic bass", _
        "033 Electric bass (finger)", _
        "034 Electric bass (pick)", _
        "035 Fretless bass", _
        "036 Slap bass 1", _
        "037 Slap bass 2", _
        "038 Synth bass 1", _
        "039 Synth bass 2", _
        "040 Violin", _
        "041 Viola", _
        "042 Cello", _
        "043 Contrabass", _
        "044 Tremolo strings", _
        "045 Pizzicato strings", _
        "046 Orchestral harp", _
        "047 Timpani", _
        "048 String ensemble 1", _
        "049 String ensemble 2", _
        "050 Synth.strings(1)", _
        "051 Synth.strings(2)", _
        "052 Choir(Aahs)", _
        "053 Voice(Oohs)", _
        "054 Synth(voice)", _
        "055 Orchestra(hit)", _
        "056 Trumpet", _
        "057 Trombone", _
        "058 Tuba", _
        "059 Muted(trumpet)", _
        "060 French(horn)", _
        "061 Brass(section)", _
        "062 Synth.brass(1)", _
        "063 Synth.brass(2)", _
        "064 Soprano sax", _
        "065 Alto sax", _
        "066 Tenor sax", _
        "067 Baritone sax", _
        "068 Oboe", _
        "069 English horn", _
        "070 Bassoon", _
        "071 Clarinet", _
        "072 Piccolo", _
        "073 Flute", _
        "074 Recorder", _
        "075 Pan flute", _
        "076 Bottle blow", _
        "077 Shakuhachi", _
        "078 Whistle", _
        "079 Ocarina", _
        "080 Lead 1 (square)", _
        "081 Lead 2 (sawtooth)", _
        "082 Lead 3 (calliope lead)", _
        "083 Lead 4 (chiff lead)", _
        "084 Lead 5 (charang)", _
        "085 Lead 6 (voice)", _
        "086 Lead 7 (fifths)", _
        "087 Lead 8 (brass + lead)", _
        "088 Pad 1 (new age)", _
        "089 Pad 2 (warm)", _
        "090 Pad 3 (polysynth)", _
        "091 Pad 4 (choir)", _
        "092 Pad 5 (bowed)", _
        "093 Pad 6 (metallic)", _
        "094 Pad 7 (halo)", _
        "095 Pad 8 (sweep)", _
        "096 FX 1 (rain)", _
        "097 FX 2 (soundtrack)", _
        "098 FX 3 (crystal)", _
        "099 FX 4 (atmosphere)", _
        "100 FX 5 (brightness)", _
        "101 FX 6 (goblins)", _
        "102 FX 7 (echoes)", _
        "103 FX 8 (sci-fi)", _
        "104 Sitar", _
        "105 Banjo", _
        "106 Shamisen", _
        "107 Koto", _
        "108 Kalimba", _
        "109 Bagpipe", _
        "110 Fiddle", _
        "111 Shanai2", _
        "112 Tinkle Bell", _
        "113 Agogo", _
        "114 Steel Drums", _
        "115 Woodblock", _
        "116 Taiko Drum", _
        "117 Melodic Tom", _
        "118 Synth Drum2", _
        "119 Reverse Cymbal", _
        "120 Guitar fret noise", _
        "121 Breath noise", _
        "122 Seashore", _
        "123 Bird tweet", _
        "124 Telephone ring", _
        "125 Helicopter", _
        "126 Applause", _
        "127 Gunshot"}
        ' BeginUpdate and EndUpdate bracket the settings so the box redraws once. DataSource binds
        ' the 128 strings, 000 to 127, directly as items.
        With SoloComboBoxInstruments
            .BeginUpdate()
            .AutoCompleteMode = AutoCompleteMode.None
            .MaxLength = 0
            .MaxDropDownItems = 30
            .CausesValidation = True
            .SelectedIndex = -1
            .DataSource = Items
            .Size = New Point(200, 100)
            .Location = New Point(300, 5)
            .Text = "Chords Instrument List"
            .BackColor = Color.FromArgb(10, 10, 10)
            .ForeColor = (Color.FromArgb(120, 120, 120))
            .ItemHeight = 50
            .EndUpdate()
        End With
        FlPanel.Controls.Add(LblcomboInfo)
        FlPanel.Controls.Add(LblInstrumInfo)
        FlPanel.Controls.Add(SoloComboBoxInstruments)
        FlPanel.Controls.Add(LblInstInfo)
        ' Keeps the box above the LblInstInfo header, whose span from x 210 to 505 covers the
        ' box's 300 to 500 position.
        SoloComboBoxInstruments.BringToFront()

        '---Add Eventos
        'Evento Leave não serve de nada ...
        AddHandler SoloComboBoxInstruments.TextChanged, AddressOf SoloComboBoxInstruments_TextChanged
        AddHandler SoloComboBoxInstruments.KeyPress, AddressOf SoloComboBoxInstruments_KeyPress
        AddHandler SoloComboBoxInstruments.KeyUp, AddressOf SoloComboBoxInstruments_KeyUp
    End Sub
    ''' <summary>
    ''' Undoes any typing. The test holds whenever the text differs from either the cue or the
    ''' remembered item, so it can fail only when both are equal. The box is then refilled with the
    ''' remembered item, or with the cue before any choice, because StrSoloInstrument starts as
    ''' Nothing and that compares equal to "".
    ''' </summary>
    Private Sub SoloComboBoxInstruments_KeyUp(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim cueText = "Solo Instrument List"
        If SoloComboBoxInstruments.Text <> cueText Or SoloComboBoxInstruments.Text <> StrSoloInstrument Then
            ' Clearing Text first and then setting SelectedText leaves the box holding only the
            ' restored string.
            If StrSoloInstrument <> "" Then
                SoloComboBoxInstruments.Text = ""
                SoloComboBoxInstruments.SelectedText = StrSoloInstrument
            Else
                SoloComboBoxInstruments.Text = ""
                SoloComboBoxInstruments.SelectedText = cueText
            End If

        End If
    End Sub
    ''' <summary>
    ''' Same reset as the KeyUp handler, so text is restored both while a key is typed and when it
    ''' is released.
    ''' </summary>
    Private Sub SoloComboBoxInstruments_KeyPress(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim cueText = "Solo Instrument List"
        If SoloComboBoxInstruments.Text <> cueText Or SoloComboBoxInstruments.Text <> StrSoloInstrument Then
            If StrSoloInstrument <> "" Then
                SoloComboBoxInstruments.Text = ""
                SoloComboBoxInstruments.SelectedText = StrSoloInstrument
            Else
                SoloComboBoxInstruments.Text = ""
                SoloComboBoxInstruments.SelectedText = cueText
            End If
        End If
    End Sub

    ''' <summary>
    ''' Acts only when the text equals a list item exactly, as it does after a pick from the
    ''' drop-down. Partial or cue text matches no item and changes nothing.
    ''' </summary>
    Private Sub SoloComboBoxInstruments_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim cueText = "Solo Instrument List"
        Dim MuteKey As Boolean = False
        If SoloComboBoxInstruments.Text <> cueText Then
            For intIndex As Integer = 0 To SoloComboBoxInstruments.Items.Count - 1
                If SoloComboBoxInstruments.Text = SoloComboBoxInstruments.Items(intIndex).ToString Then
                    ' Val reads the leading digits, so "024 Acoustic guitar (nylon)" gives program
                    ' 24.
                    Instrument1InMemory = CInt(Val(Mid(SoloComboBoxInstruments.Text, 1, 3)))
                    StrSoloInstrument = SoloComboBoxInstruments.Text
                    'String input 
                    Instrument1InMemory = CInt(Val(Mid(StrSoloInstrument, 1, 3)))
                    ' The program change goes out at once, so the device switches before the next
                    ' key press sends it again.
                    ChangeInstrument(Instrument1InMemory)
                    LblInstrumInfo.Text = StrSoloInstrument
                    LblcomboInfo.Text = Instrument1InMemory.ToString
                    MuteKey = True
                End If
            Next
        Else
            If MuteKey = False Then
                SoloComboBoxInstruments.Text = cueText
            End If
        End If

    End Sub

    ''' <summary>
    ''' Builds the chord list with the same layout steps and the same typing guards as the
    ''' instrument list, over the Coral header at x 520.
    ''' </summary>
    Public Sub CreateComboBoxAcordes()
        LblAcordesInfo = New Label With {.BackColor = Color.Coral, _
                                       .Font = New Font("Arial", 9, FontStyle.Bold), _
                                       .BorderStyle = BorderStyle.FixedSingle, _
                                       .Text = "Tipo de Acorde", _
                                       .Location = New Point(520, 5), _
                                       .Size = New Point(320, 25), _
                                       .TextAlign = ContentAlignment.TopLeft}
        With LblcomboChordInfo
            .AutoSize = True
            .Location = New Point(255, 5)
            .Font = New Font("Arial", 8, FontStyle.Bold)
            .ForeColor = (Color.FromArgb(120, 120, 120))
            .BorderStyle = BorderStyle.FixedSingle
            .TextAlign = ContentAlignment.MiddleLeft
            .BackColor = Color.FromArgb(10, 10, 10)
            .Visible = False
        End With
        With LblChordInfo
            .AutoSize = True
            .Location = New Point(250, 10)
            .Font = New Font("Arial", 8, FontStyle.Bold)
            .ForeColor = (Color.FromArgb(120, 120, 120))
            .BorderStyle = BorderStyle.FixedSingle
            .TextAlign = ContentAlignment.MiddleLeft
            .BackColor = Color.FromArgb(10, 10, 10)
            .Visible = False
        End With
        ' These strings become ChordsName as they are. Each one other than "No Chords" must match
        ' a Case in EstruturaDosIntervalos_Mouse exactly, and case matters: "M" and "m" are
        ' different chords. "No Chords" matches no Case and switches the keys to single notes.
        Dim lbItems() As String = {"No Chords", "M", "M+", "M6J", "M6M", "M7", "M(5m)7m", "M(5m)7Dim", "m", "m+", "m6J", "m6M", "m7", "m(5m)7m", "m(5m)7Dim"}
        With ChordsComboBox
            .BeginUpdate()
            .AutoCompleteMode = AutoCompleteMode.None
            .MaxLength = 0
            .MaxDropDownItems = 30
            .CausesValidation = True
            .SelectedIndex = -1
            .DataSource = lbItems
            .Size = New Point(200, 100)
            .Location = New Point(630, 5)
            .Text = "Chords List"
            .BackColor = Color.FromArgb(10, 10, 10)
            .ForeColor = (Color.FromArgb(120, 120, 120))
            .ItemHeight = 50
            .EndUpdate()
        End With
        FlPanel.Controls.Add(LblcomboChordInfo)
        FlPanel.Controls.Add(LblChordInfo)
        FlPanel.Controls.Add(ChordsComboBox)
        FlPanel.Controls.Add(LblAcordesInfo)
        ' Keeps the box in front of the LblAcordesInfo header, which spans x 520 to 840 and
        ' contains the box at 630 to 830.
        ChordsComboBox.BringToFront()

        '---Add Eventos
        'Evento Leave não serve de nada ...
        AddHandler ChordsComboBox.TextChanged, AddressOf ChordsComboBox_TextChanged
        AddHandler ChordsComboBox.KeyPress, AddressOf ChordsComboBox_KeyPress
        AddHandler ChordsComboBox.KeyUp, AddressOf ChordsComboBox_KeyUp
        '---
    End Sub
    ''' <summary>
    ''' Same guard as the instrument box: typed text is replaced by the last chosen chord name, or
    ''' by the cue while StrSoloChord is still Nothing.
    ''' </summary>
    Private Sub ChordsComboBox_KeyUp(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim cueText = "Chords List"
        If ChordsComboBox.Text <> cueText Or ChordsComboBox.Text <> StrSoloChord Then
            If StrSoloChord <> "" Then
                ChordsComboBox.Text = ""
                ChordsComboBox.SelectedText = StrSoloChord
            Else
                ChordsComboBox.Text = ""
                ChordsComboBox.SelectedText = cueText
            End If

        End If
    End Sub
    Private Sub ChordsComboBox_KeyPress(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim cueText = "Chords List"
        If ChordsComboBox.Text <> cueText Or ChordsComboBox.Text <> StrSoloChord Then
            If StrSoloChord <> "" Then
                ChordsComboBox.Text = ""
                ChordsComboBox.SelectedText = StrSoloChord
            Else
                ChordsComboBox.Text = ""
                ChordsComboBox.SelectedText = cueText
            End If
        End If
    End Sub
    ''' <summary>
    ''' Only an exact match with a list item changes state. ChordsName is what the key handlers
    ''' read, so a new chord takes effect on the next key press without anything being sent.
    ''' </summary>
    Private Sub ChordsComboBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim cueText = "Chords List"
        Dim MuteKey As Boolean = False
        If ChordsComboBox.Text <> cueText Then
            For intIndex As Integer = 0 To ChordsComboBox.Items.Count - 1
                If ChordsComboBox.Text = ChordsComboBox.Items(intIndex).ToString Then
                    ChordInMemory = ChordsComboBox.Text
                    StrSoloChord = ChordsComboBox.Text
                    'String input 
                    ChordInMemory = StrSoloChord
                    ChordsName = ChordInMemory
                    LblChordInfo.Text = StrSoloChord
                    LblcomboInfo.Text = ChordInMemory
                    MuteKey = True
                End If
            Next
        Else
            If MuteKey = False Then
                ChordsComboBox.Text = cueText
            End If
        End If
    End Sub

#End Region
#Region "->   Criação das Oitavas"


    ''' <summary>
    ''' Lays out five 20-pixel labels 19 pixels apart starting at x 100, so neighbours share a
    ''' border pixel. Label k sits at 100 + 19 * (k - 1), which puts label 5 at 176 to 196, inside
    ''' the Oitavas header that spans 20 to 200.
    ''' </summary>
    Public Sub CreateOctaveButtons()
        InfoOctavas = New Label With {.BackColor = Color.Bisque, _
                                       .Font = New Font("Arial", 9, FontStyle.Bold), _
                                       .BorderStyle = BorderStyle.FixedSingle, _
                                       .Text = "Oitavas", _
                                       .Location = New Point(20, 5), _
                                       .Size = New Point(180, 25), _
                                       .TextAlign = ContentAlignment.TopLeft}
        'Variables 
        Dim StartPosRelative As Point = New Point(100, 5)
        Dim Add19 As Integer = 0
        For index As Integer = 1 To 5
            lblOctave(index) = New Label
            With lblOctave(index)
                .Text = index
                .Font = New Font("Arial", 10, FontStyle.Bold)
                .Size = New Point(20, 20)
                .BorderStyle = BorderStyle.FixedSingle
                .Location = New Point(StartPosRelative.X + Add19, StartPosRelative.Y)
                .ForeColor = (Color.FromArgb(120, 120, 120))
                .BackColor = Color.FromArgb(20, 20, 20)
                .TextAlign = ContentAlignment.MiddleCenter
                .BringToFront()
                '--Evento  Do Label Oitavas 
                AddHandler .MouseDown, AddressOf lblOctave_MouseDown
                AddHandler .MouseEnter, AddressOf lblOctave_MouseEnter
                AddHandler .MouseLeave, AddressOf lblOctave_MouseLeave
            End With
            Add19 += 19
            FlPanel.Controls.Add(lblOctave(index))
        Next
        'Add .. 
        FlPanel.Controls.Add(InfoOctavas)
        ' Highlights octave 1 to match the starting value of the Octave field; lblOctave_MouseDown
        ' keeps the highlight and the field in step afterwards.
        lblOctave(1).BackColor = Color.FromArgb(150, 150, 150)
        lblOctave(1).ForeColor = Color.FromArgb(10, 10, 10)
    End Sub

    ''' <summary>
    ''' All five labels are dimmed first so that exactly one ends up highlighted. The index found
    ''' for the clicked label is 1 to 5, and it becomes Octave, which moves every later note by 12
    ''' semitones per step.
    ''' </summary>
    Private Sub lblOctave_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim Index As Integer = Array.IndexOf(lblOctave, sender)
        For labelIndex As Integer = 1 To 5
            lblOctave(labelIndex).BackColor = Color.FromArgb(20, 20, 20)
            lblOctave(labelIndex).ForeColor = Color.FromArgb(120, 120, 120)
        Next
        lblOctave(Index).BackColor = Color.FromArgb(150, 150, 150)
        lblOctave(Index).ForeColor = Color.FromArgb(10, 10, 10)
        'Mandar Para a variável
        Octave = Index
    End Sub
    ''' <summary>
    ''' This and the Leave handler show a hand cursor only while the pointer is over an octave
    ''' label.
    ''' </summary>
    Private Sub lblOctave_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.Cursor = Cursors.Hand
    End Sub
    Private Sub lblOctave_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.Cursor = Cursors.Default
    End Sub
#End Region
#Region "->   Funçoes para Mover a Música nas Suas Oitavas"

    ''' <summary>
    ''' Turns the interval distances into absolute key indices for the pressed key. It must run
    ''' before EstruturaDosIntervalos_Mouse, which copies these fields. Example: 5 gives TerçaMaior
    ''' 9, QuintaJusta 12 and SétimaJusta 16, the keys E, #G, B and #D. The parameter shadows the
    ''' field of the same name, so the field is not changed here.
    ''' </summary>
    Public Sub EstruturaDosAcordesMouse(ByVal Fundamental As Integer)
        TerçaMaior = Fundamental + 4
        TerçaMenor = Fundamental + 3

        QuartaMenor = Fundamental + 4
        QuartaJusta = Fundamental + 5
        QuartaMaior = Fundamental + 6

        QuintaMenor = Fundamental + 6
        QuintaJusta = Fundamental + 7
        QuintaMaior = Fundamental + 8

        SextaMenor = Fundamental + 8
        SextaJusta = Fundamental + 9
        SextaMaior = Fundamental + 10

        SétimaMenor = Fundamental + 10
        SétimaJusta = Fundamental + 11
        SétimaMaior = Fundamental + 12
    End Sub
    ''' <summary>
    ''' Clears Intervalos with ReDim and fills the one row that belongs to ChordsName, writing the
    ''' name into column 0 of the same Tonalidades row. Select Case compares the Boolean ChordsName
    ''' &lt;&gt; "" with each Boolean Case expression, so for a non-empty name the first Case whose
    ''' equality is True runs. A name with no Case, such as "No Chords", fills nothing.
    ''' </summary>
    Public Sub EstruturaDosIntervalos_Mouse(ByVal Fundamental As Integer)
        'Deste modo vamos obter apenas as notas tocadas para os acordes
        ReDim Intervalos(30, 5)
        Select Case ChordsName <> ""
            Case ChordsName = "M"
                Tonalidades(0, 0) = "M"
                ' Example: "M" on key 1 fills row 0 with 1, 5, 8, -1, -1, the keys C, E and G.
                Intervalos.SetValue(Fundamental, 0, 0)
                Intervalos.SetValue(TerçaMaior, 0, 1)
                Intervalos.SetValue(QuintaJusta, 0, 2)
                Intervalos.SetValue(-1, 0, 3)
                Intervalos.SetValue(-1, 0, 4)
            Case ChordsName = "M+"
                Tonalidades(1, 0) = "M+"
                Intervalos.SetValue(Fundamental, 1, 0)
                Intervalos.SetValue(TerçaMaior, 1, 1)
                Intervalos.SetValue(QuintaMaior, 1, 2)
                Intervalos.SetValue(-1, 1, 3)
                Intervalos.SetValue(-1, 1, 4)
            Case ChordsName = "M6J"
                Tonalidades(2, 0) = "M6J"
                Intervalos.SetValue(Fundamental, 2, 0)
                Intervalos.SetValue(TerçaMaior, 2, 1)
                Intervalos.SetValue(QuintaJusta, 2, 2)
                Intervalos.SetValue(SextaJusta, 2, 3)
                Intervalos.SetValue(-1, 2, 4)
            Case ChordsName = "M6M"
                Tonalidades(3, 0) = "M6M"
                Intervalos.SetValue(Fundamental, 3, 0)
                Intervalos.SetValue(TerçaMaior, 3, 1)
                Intervalos.SetValue(QuintaJusta, 3, 2)
                Intervalos.SetValue(SextaMaior, 3, 3)
                Intervalos.SetValue(-1, 3, 4)
            Case ChordsName = "M7"
                Tonalidades(4, 0) = "M7"
                Intervalos.SetValue(Fundamental, 4, 0)
                Intervalos.SetValue(TerçaMaior, 4, 1)
                Intervalos.SetValue(QuintaJusta, 4, 2)
                Intervalos.SetValue(SétimaJusta, 4, 3)
                Intervalos.SetValue(-1, 4, 4)
            Case ChordsName = "M(5m)7m"
                Tonalidades(5, 0) = "M(5m)7m"
                Intervalos.SetValue(Fundamental, 5, 0)
                Intervalos.SetValue(TerçaMaior, 5, 1)
                Intervalos.SetValue(QuintaMenor, 5, 2)
                Intervalos.SetValue(SétimaMenor, 5, 3)
                Intervalos.SetValue(-1, 5, 4)
            Case ChordsName = "M(5m)7Dim"
                Tonalidades(6, 0) = "M(5m)7Dim"
                Intervalos.SetValue(Fundamental, 6, 0)
                Intervalos.SetValue(TerçaMaior, 6, 1)
                Intervalos(6, 2) = QuintaMenor
                ' The diminished seventh is nine semitones up, the same distance SextaJusta holds,
                ' so that field stands in for it here and in the minor form.
                Intervalos.SetValue(SextaJusta, 6, 3)
                Intervalos.SetValue(-1, 6, 4)

            ' Minor rows start at 15. Example: "m7" on key 1 gives row 19 as 1, 4, 8, 12, -1, the
            ' keys C, #D, G and B.
            Case ChordsName = "m"
                Tonalidades(15, 0) = "m"
                Intervalos.SetValue(Fundamental, 15, 0)
                Intervalos.SetValue(TerçaMenor, 15, 1)
                Intervalos.SetValue(QuintaJusta, 15, 2)
                Intervalos.SetValue(-1, 15, 3)
                Intervalos.SetValue(-1, 15, 4)
            Case ChordsName = "m+"
                Tonalidades(16, 0) = "m+"
                Intervalos.SetValue(Fundamental, 16, 0)
                Intervalos.SetValue(TerçaMenor, 16, 1)
                Intervalos.SetValue(QuintaMaior, 16, 2)
                Intervalos.SetValue(-1, 16, 3)
                Intervalos.SetValue(-1, 16, 4)
            Case ChordsName = "m6J"
                Tonalidades(17, 0) = "m6J"
                Intervalos.SetValue(Fundamental, 17, 0)
                Intervalos.SetValue(TerçaMenor, 17, 1)
                Intervalos.SetValue(QuintaJusta, 17, 2)
                Intervalos.SetValue(SextaJusta, 17, 3)
                Intervalos.SetValue(-1, 17, 4)
            Case ChordsName = "m6M"
                Tonalidades(18, 0) = "m6M"
                Intervalos.SetValue(Fundamental, 18, 0)
                Intervalos.SetValue(TerçaMenor, 18, 1)
                Intervalos.SetValue(QuintaJusta, 18, 2)
                Intervalos.SetValue(SextaMaior, 18, 3)
                Intervalos.SetValue(-1, 18, 4)
            Case ChordsName = "m7"
                Tonalidades(19, 0) = "m7"
                Intervalos.SetValue(Fundamental, 19, 0)
                Intervalos.SetValue(TerçaMenor, 19, 1)
                Intervalos.SetValue(QuintaJusta, 19, 2)
                Intervalos.SetValue(SétimaJusta, 19, 3)
                Intervalos.SetValue(-1, 19, 4)
            Case ChordsName = "m(5m)7m"
                Tonalidades(20, 0) = "m(5m)7m"
                Intervalos.SetValue(Fundamental, 20, 0)
                Intervalos.SetValue(TerçaMenor, 20, 1)
                Intervalos.SetValue(QuintaMenor, 20, 2)
                Intervalos.SetValue(SétimaMenor, 20, 3)
                Intervalos.SetValue(-1, 20, 4)
            Case ChordsName = "m(5m)7Dim"
                Tonalidades(21, 0) = "m(5m)7Dim"
                Intervalos.SetValue(Fundamental, 21, 0)
                Intervalos.SetValue(TerçaMenor, 21, 1)
                Intervalos.SetValue(QuintaMenor, 21, 2)
                Intervalos.SetValue(SextaJusta, 21, 3)
                Intervalos.SetValue(-1, 21, 4)


        End Select
        'Pegar no valor da tonalidade e percorrer if/else , para obter notas tocadas


    End Sub


    'Soluçao para o Problema do MouseMove :
    'http://www.tek-tips.com/gfaqs.cgi?read=15267617
    Public Sub lblChordsTeclas_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        ' Any runtime error in this handler moves on to the next statement instead of leaving the
        ' mouse event.
        On Error Resume Next
        'Mandar para a Criação da Escala Três tons pares e quatro tons impares, e uma tónica
        ChangeInstrument(Instrument1InMemory)
        ' QuickPlay counts the chord keys found, and that count picks the three- or four-note play
        ' branch below.
        Dim QuickPlay As Integer = 0
        ' The index of the sender is stored in the shared Fundamental field, which MouseLeave
        ' later reads to know which key to repaint. A sender not in the array gives -1, and the
        ' check below ignores it.
        Fundamental = Array.IndexOf(lblTeclas, sender)
        If Fundamental >= 0 Then
            Isclicked = True
            If ChordsName <> "No Chords" And ChordsName <> "" Then
                ' The offsets must be computed before the row copy that reads them.
                EstruturaDosAcordesMouse(Fundamental)
                EstruturaDosIntervalos_Mouse(Fundamental)
                If Me.Visible = False Then
                    txtInfoChords.Visible = True
                End If
                txtInfoChords.Text = "O Seu Acorde :  "
                ' Looks for the Tonalidades row named by ChordsName. The inner loop greys each
                ' chord key and appends its label text, so "M" on key 1 with Portuguese sharps
                ' reads DÓ, MI and SOL.
                For IndexChordString = 0 To 30
                    If ChordsName = Tonalidades(IndexChordString, 0) Then
                        For InnerIndexIntv As Integer = 0 To 4
                            If Intervalos(IndexChordString, InnerIndexIntv) <> -1 Then
                                QuickPlay += 1
                                lblTeclas(Intervalos(IndexChordString, InnerIndexIntv)).BackColor = Color.Gray

                                txtInfoChords.AppendText(lblTeclas(Intervalos(IndexChordString, InnerIndexIntv)).Text & " ... ")

                            End If
                        Next
                        ' Every recipe fills columns 0 to 2 or 0 to 3 without gaps and pads the
                        ' rest with -1, so the count matches the filled prefix and only those
                        ' columns are played.
                        If QuickPlay = 3 Then
                            PlayMusicalNote(Intervalos(IndexChordString, 0), VolumeKey, Octave)
                            PlayMusicalNote(Intervalos(IndexChordString, 1), VolumeKey, Octave)
                            PlayMusicalNote(Intervalos(IndexChordString, 2), VolumeKey, Octave)
                            Exit For
                        ElseIf QuickPlay = 4 Then
                            PlayMusicalNote(Intervalos(IndexChordString, 0), VolumeKey, Octave)
                            PlayMusicalNote(Intervalos(IndexChordString, 1), VolumeKey, Octave)
                            PlayMusicalNote(Intervalos(IndexChordString, 2), VolumeKey, Octave)
                            PlayMusicalNote(Intervalos(IndexChordString, 3), VolumeKey, Octave)
                            Exit For
                        End If
                    End If
                Next
            ElseIf ChordsName = "No Chords" Or ChordsName = "" Then
                ' Single-note mode plays the pressed key alone. Each key is in exactly one colour
                ' list, so one of the two lines greys it.
                PlayMusicalNote(Fundamental, VolumeKey, Octave)
                If numKeysWhite.Contains(Fundamental) Then lblTeclas(Fundamental).BackColor = Color.Gray
                If numKeysBlack.Contains(Fundamental) Then lblTeclas(Fundamental).BackColor = Color.Gray
            End If
        End If
    End Sub

    ''' <summary>
    ''' A label captures the mouse when a button is pressed on it, so sender is the key that got
    ''' MouseDown even if the pointer has moved. The notes are released from the Intervalos row
    ''' built at press time, and each key is repainted white or black by list membership.
    ''' </summary>
    Public Sub lblChordsTeclas_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        On Error Resume Next
        'EVENTO MouseOver para piano vai tocar as notas mas apenas se a tecla estiver carregada 
        Fundamental = Array.IndexOf(lblTeclas, sender)
        Isclicked = False
        If ChordsName <> "No Chords" And ChordsName <> "" Then
            For IndexChordString = 0 To 30
                If ChordsName = Tonalidades(IndexChordString, 0) Then
                    For InnerIndexIntv As Integer = 0 To 4
                        If Intervalos(IndexChordString, InnerIndexIntv) <> -1 Then
                            OffMusicalNote(Intervalos(IndexChordString, InnerIndexIntv), Octave)
                            If numKeysWhite.Contains(Intervalos(IndexChordString, InnerIndexIntv)) Then
                                lblTeclas(Intervalos(IndexChordString, InnerIndexIntv)).BackColor = Color.White
                            Else
                                lblTeclas(Intervalos(IndexChordString, InnerIndexIntv)).BackColor = Color.Black
                            End If
                        End If
                    Next
                End If
            Next
        Else
            ' Single-note release uses the same key index and octave shift as the press.
            OffMusicalNote(Fundamental, Octave)
            If numKeysWhite.Contains(Fundamental) Then
                lblTeclas(Fundamental).BackColor = Color.White
            Else
                If numKeysBlack.Contains(Fundamental) Then
                    lblTeclas(Fundamental).BackColor = Color.Black
                Else
                    lblTeclas(Fundamental).BackColor = Color.Black
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Fires on the pressed key while the button is held, because of that mouse capture, and reads
    ''' the cursor in form coordinates. During a drag, when the pointer leaves the pressed key's
    ''' span from Left to Left + Width + 5, it writes the numbers into the readout and calls the two
    ''' MouseEventsAcordes helpers, the up helper before the down helper.
    ''' </summary>
    Private Sub lblChordsTeclas_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        'Alternativa para melhorar a velocidade do MouseMove Event 
        'será necessário os Valores do Panel no form*
        'Calcular o tamanho dos campos das Teclas 
        'Deste modo há mais probablidade de funcionar que antes !
        Dim IndexKey As Integer = Array.IndexOf(lblTeclas, sender)
        Dim MouseLoc As Point = Me.PointToClient(Cursor.Position)
        Dim X As Integer = MouseLoc.X
        Dim Y As Integer = MouseLoc.Y
        Me.Cursor = Cursors.Hand

        'tecla Altura
        If (Y > 130 And Y < 330) = True Then
            If Isclicked = True Then
                If (X > 30 And X < 1000) = True Then

                    ' The extra 5 pixels on the right keep a small overshoot past a key's edge
                    ' from counting as leaving it.
                    If ((X < lblTeclas(IndexKey).Left + 1) Or
                        (X > lblTeclas(IndexKey).Left + (lblTeclas(IndexKey).Width + 5))) And
                         (Isclicked = True) Then


                        txtInfoChords.Text = "Mouse X : " & CStr(X) & "  Tecla Left : " & CStr(lblTeclas(IndexKey).Left) & "  Tecla Rigth : " & CStr(lblTeclas(IndexKey).Left + (lblTeclas(IndexKey).Width + 5))
                        MouseEventsAcordes.EventoUpAcordes()
                        MouseEventsAcordes.EventoDownAcordes()

                    End If
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Releases and repaints like MouseUp, but takes the key and the pressed state as parameters
    ''' that shadow the fields of the same names. It does nothing unless that flag is True and the
    ''' key index is above 0, which excludes the -1 from IndexOf and the unused slot 0.
    ''' </summary>
    Public Sub lblChordsTeclas_Deslocamento(ByVal Fundamental As Integer, ByVal Isclicked As Boolean)
        On Error Resume Next
        If Isclicked = True And Fundamental > 0 Then
            If ChordsName <> "No Chords" And ChordsName <> "" Then
                For IndexChordString = 0 To 30
                    If ChordsName = Tonalidades(IndexChordString, 0) Then
                        For InnerIndexIntv As Integer = 0 To 4
                            If Intervalos(IndexChordString, InnerIndexIntv) <> -1 Then
                                OffMusicalNote(Intervalos(IndexChordString, InnerIndexIntv), Octave)
                                If numKeysWhite.Contains(Intervalos(IndexChordString, InnerIndexIntv)) Then
                                    lblTeclas(Intervalos(IndexChordString, InnerIndexIntv)).BackColor = Color.White
                                Else
                                    lblTeclas(Intervalos(IndexChordString, InnerIndexIntv)).BackColor = Color.Black
                                End If
                            End If
                        Next
                    End If
                Next
            Else
                OffMusicalNote(Fundamental, Octave)
                If numKeysWhite.Contains(Fundamental) Then
                    lblTeclas(Fundamental).BackColor = Color.White
                Else
                    If numKeysBlack.Contains(Fundamental) Then
                        lblTeclas(Fundamental).BackColor = Color.Black
                    Else
                        lblTeclas(Fundamental).BackColor = Color.Black
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Repaints only when no button is held, so a key that is pressed and dragged off stays grey
    ''' until release. Fundamental &gt; 0 also skips the case where no key has been pressed yet.
    ''' </summary>
    Private Sub lblChordsTeclas_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs)

        If Isclicked = False And Fundamental > 0 Then
            If ChordsName <> "No Chords" And ChordsName <> "" Then
                ' In chord mode the helper rebuilds the chord around the shared Fundamental and
                ' repaints those keys; the Else branch repaints only that one key.
                lblChordsTeclas_MouseLeave_RestoreColores(Fundamental)
                Me.Cursor = Cursors.Default
            Else
                If numKeysWhite.Contains(Fundamental) Then
                    lblTeclas(Fundamental).BackColor = Color.White
                Else
                    If numKeysBlack.Contains(Fundamental) Then
                        lblTeclas(Fundamental).BackColor = Color.Black
                    Else
                        lblTeclas(Fundamental).BackColor = Color.Black
                    End If
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Recomputes the chord from the given key before repainting, so the keys restored are the ones
    ''' that key's chord greyed on press. The Else branch handles single-note mode by key colour
    ''' alone.
    ''' </summary>
    Private Sub lblChordsTeclas_MouseLeave_RestoreColores(ByVal Fundamental As Integer)
        On Error Resume Next
        EstruturaDosAcordesMouse(Fundamental)
        EstruturaDosIntervalos_Mouse(Fundamental)
        If ChordsName <> "No Chords" And ChordsName <> "" Then

            For IndexChordString = 0 To 30
                If ChordsName = Tonalidades(IndexChordString, 0) Then
                    For InnerIndexIntv As Integer = 0 To 4
                        If Intervalos(IndexChordString, InnerIndexIntv) <> -1 Then
                            If numKeysWhite.Contains(Intervalos(IndexChordString, InnerIndexIntv)) Then
                                lblTeclas(Intervalos(IndexChordString, InnerIndexIntv)).BackColor = Color.White
                            Else
                                lblTeclas(Intervalos(IndexChordString, InnerIndexIntv)).BackColor = Color.Black
                            End If
                        End If
                    Next
                End If
            Next
        Else
            If numKeysWhite.Contains(Fundamental) Then
                lblTeclas(Fundamental).BackColor = Color.White
            Else
                lblTeclas(Fundamental).BackColor = Color.Black
            End If
        End If
    End Sub

    ''' <summary>
    ''' Creates the four spelling buttons and the Code button in one row from x 850 to 1100, each 50
    ''' pixels wide and past the visible panel width, and wires each to its click handler.
    ''' </summary>
    Private Sub OpçõesDeLingua()
        btnOpçãoSusEN = New Button With {.BackColor = Color.BlueViolet, _
                                        .Font = New Font("Arial", 9, FontStyle.Bold), _
                                        .Text = "EN #", _
                                        .Location = New Point(850, 5), _
                                        .Size = New Point(50, 25), _
                                        .TextAlign = ContentAlignment.MiddleCenter}
        btnOpçãoBemEN = New Button With {.BackColor = Color.Red, _
                                    .Font = New Font("Arial", 9, FontStyle.Bold), _
                                    .Text = "EN b", _
                                    .Location = New Point(900, 5), _
                                    .Size = New Point(50, 25), _
                                    .TextAlign = ContentAlignment.MiddleCenter}
        btnOpçãoSusPT = New Button With {.BackColor = Color.BlueViolet, _
                                         .Font = New Font("Arial", 9, FontStyle.Bold), _
                                         .Text = "PT #", _
                                         .Location = New Point(950, 5), _
                                         .Size = New Point(50, 25), _
                                         .TextAlign = ContentAlignment.MiddleCenter}
        btnOpçãoBemPT = New Button With {.BackColor = Color.Red, _
                                      .Font = New Font("Arial", 9, FontStyle.Bold), _
                                      .Text = "PT b", _
                                      .Location = New Point(1000, 5), _
                                      .Size = New Point(50, 25), _
                                      .TextAlign = ContentAlignment.MiddleCenter}

        btnCode = New Button With {.BackColor = Color.Yellow, _
                          .Font = New Font("Arial", 9, FontStyle.Bold), _
                          .Text = "Code", _
                          .Location = New Point(1050, 5), _
                          .Size = New Point(50, 25), _
                          .TextAlign = ContentAlignment.MiddleCenter}
        FlPanel.Controls.Add(btnOpçãoSusEN)
        FlPanel.Controls.Add(btnOpçãoSusPT)
        FlPanel.Controls.Add(btnOpçãoBemEN)
        FlPanel.Controls.Add(btnOpçãoBemPT)
        FlPanel.Controls.Add(btnCode)

        '--Eventos 
        AddHandler btnOpçãoSusEN.MouseClick, AddressOf btnOpçãoSusEN_MouseClick
        AddHandler btnOpçãoSusPT.MouseClick, AddressOf btnOpçãoSusPT_MouseClick
        AddHandler btnOpçãoBemEN.MouseClick, AddressOf btnOpçãoBemEN_MouseClick
        AddHandler btnOpçãoBemPT.MouseClick, AddressOf btnOpçãoBemPT_MouseClick
        AddHandler btnCode.MouseClick, AddressOf btnCode_MouseClick
        '---------
    End Sub


#End Region
#Region "-> OpçõesDeLingua"

    ''' <summary>
    ''' Each spelling function sets English or Portuguese headers and the window title. It then
    ''' renames every key with the same 1-to-12 cycle that CreateMusicalKeyBoard uses, so key 13
    ''' gets the name of key 1, and it needs the keys to exist first. DoEvents lets the new texts
    ''' paint before returning, and the result is always True.
    ''' </summary>
    Public Function FuncMudaParaENsus() As Boolean
        LblInstInfo.Text = "Instrument"
        InfoOctavas.Text = "Octaves"
        LblAcordesInfo.Text = "Chords List"
        txtInfoChords.Text = "Your Chords  :   "
        Me.Text = "Acordes Musicais  " & ApplicationTitle

        Dim noteIndex As Integer = 0
        For InnerPosition = 1 To (lblTeclas.Count - 1)
            noteIndex += 1
            If noteIndex <= 12 Then lblTeclas(InnerPosition).Text = DozeNotasComSustenidosEN(noteIndex)
            lblTeclas(InnerPosition).TextAlign = ContentAlignment.BottomCenter
            If InnerPosition Mod 12 = 0 Then noteIndex = 0
        Next
        Application.DoEvents()
        Return True
    End Function
    ''' <summary>
    ''' Portuguese headers with sharp names. These are the same names CreateMusicalKeyBoard gives
    ''' the keys when it creates them.
    ''' </summary>
    Public Function FuncMudaParaPTsus() As Boolean
        LblInstInfo.Text = "Instrumento"
        InfoOctavas.Text = "Oitavas"
        LblAcordesInfo.Text = "Lista de Acordes"
        txtInfoChords.Text = "O Seu Acorde :   "
        Me.Text = "Acordes Musicais  " & ApplicationTitle
        Dim noteIndex As Integer = 0
        For InnerPosition = 1 To (lblTeclas.Count - 1)
            noteIndex += 1
            If noteIndex <= 12 Then lblTeclas(InnerPosition).Text = DozeNotasComSustenidos(noteIndex)
            lblTeclas(InnerPosition).TextAlign = ContentAlignment.BottomCenter
            If InnerPosition Mod 12 = 0 Then noteIndex = 0
        Next
        Application.DoEvents()
        Return True
    End Function
    ''' <summary>
    ''' English headers with flat names, so the black key after C reads bD.
    ''' </summary>
    Public Function FuncMudaParaENbem() As Boolean
        LblInstInfo.Text = "Instrument"
        InfoOctavas.Text = "Octaves"
        LblAcordesInfo.Text = "Chords List"
        txtInfoChords.Text = "Your Chords  :   "
        Me.Text = "Acordes Musicais  " & ApplicationTitle
        Dim noteIndex As Integer = 0
        For InnerPosition = 1 To (lblTeclas.Count - 1)
            noteIndex += 1
            If noteIndex <= 12 Then lblTeclas(InnerPosition).Text = DozeNotasComBemóisEN(noteIndex)
            lblTeclas(InnerPosition).TextAlign = ContentAlignment.BottomCenter
            If InnerPosition Mod 12 = 0 Then noteIndex = 0
        Next
        Application.DoEvents()
        Return True
    End Function
    ''' <summary>
    ''' Portuguese headers with flat names, so keys 2 and 14 both read bRÉ.
    ''' </summary>
    Public Function FuncMudaParaPTBem() As Boolean
        LblInstInfo.Text = "Instrumento"
        InfoOctavas.Text = "Oitavas"
        LblAcordesInfo.Text = "Lista de Acordes"
        txtInfoChords.Text = "O Seu Acorde :   "
        Me.Text = "Acordes Musicais  " & ApplicationTitle
        Dim noteIndex As Integer = 0
        For InnerPosition = 1 To (lblTeclas.Count - 1)
            noteIndex += 1
            If noteIndex <= 12 Then lblTeclas(InnerPosition).Text = DozeNotasComBemóis(noteIndex)
            lblTeclas(InnerPosition).TextAlign = ContentAlignment.BottomCenter
            If InnerPosition Mod 12 = 0 Then noteIndex = 0
        Next
        Application.DoEvents()
        Return True
    End Function
#End Region


End Class
