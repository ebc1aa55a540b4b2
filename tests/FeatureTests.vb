''' <summary>One test for each thing that the program offers a user, through Form1 as the program starts it.</summary>
Public Class FeatureTests

    <Fact>
    Sub Start_OpensTheKeyboardAndTheMidiMapper()
        ' Each test opens its own Form1 through Open, which points the MIDI stub at a per-process
        ' file and shows the form before any event is raised, and Using disposes that form before
        ' the next test.
        Using form = Open()
            Assert.StartsWith("Acordes Musicais  AcordesMusicais   Version 1.0.0 ", form.Text)
            Dim keys = Field(Of Label())(form, "lblTeclas").Skip(1)
            Assert.All(keys, Sub(k) Assert.Same(Field(Of Panel)(form, "FlPanel"), k.Parent))
            ' Skip(1) drops element 0 of the key array, so keys 1 to 61 are counted: 36 white plus
            ' 25 black make the 61 keys the other tests index into.
            Assert.Equal(36, keys.Count(Function(k) k.BackColor = Color.White))
            Assert.Equal(25, keys.Count(Function(k) k.BackColor = Color.Black))
            ' Octave label 1 carries the highlight colour at start, and that octave puts key 1 on
            ' note 0x22.
            Assert.Equal(Color.FromArgb(150, 150, 150), Field(Of Label())(form, "lblOctave")(1).BackColor)
            ' ChangeInstrument returns True when the send fails, as it does on any handle but Load's.
            Assert.False(form.ChangeInstrument(0))
        End Using
    End Sub

    <Fact>
    Sub OneNote_PlaysWhileTheKeyIsHeld()
        Using form = Open()
            ' Each message reads as hex with the status byte last: C0 is a program change, 90 a
            ' note-on and 80 a note-off. Key 1 sends program 0 twice, then note 0x22 (34) at
            ' velocity 0x7F.
            Assert.Equal({"0000C0", "0000C0", "7F2290"}, Press(form, 1))
            Assert.Equal(Color.Gray, Key(form, 1).BackColor)
            ' Release sends a single note-off for the same note, with no program change.
            Assert.Equal({"002280"}, Release(form, 1))
            Assert.Equal(Color.White, Key(form, 1).BackColor)
        End Using
    End Sub

    <Fact>
    Sub Octave_ShiftsTheNotesByTwelvePerStep()
        Using form = Open()
            Dim octaves = Field(Of Label())(form, "lblOctave")
            Raise(octaves(3), "OnMouseDown", LeftButton)
            ' Choosing octave 3 moves the highlight off label 1, and key 1 then plays 0x3A (58),
            ' which is 34 plus two steps of 12.
            Assert.Equal({3}, Enumerable.Range(1, 5).Where(Function(i) octaves(i).BackColor = Color.FromArgb(150, 150, 150)))
            Assert.Equal("7F3A90", Press(form, 1).Last())
            Raise(octaves(5), "OnMouseDown", LeftButton)
            ' Key 46 in octave 5 is note 127, the last that MIDI has, and key 47 would be 128.
            Assert.Equal("7F7F90", Press(form, 46).Last())
            ' Note 128 is outside MIDI's range, so only the program changes go out, and the
            ' release has no note to stop.
            Assert.Equal({"0000C0", "0000C0"}, Press(form, 47))
            Assert.Empty(Release(form, 47))
        End Using
    End Sub

    <Fact>
    Sub Instrument_IsSentWhenChosenAndBeforeEachNote()
        Using form = Open()
            Dim instruments = Field(Of ComboBox)(form, "_SoloComboBoxInstruments")
            ' Program 0x18 is 24, the number that starts the item text, while a text that matches
            ' no item sends nothing.
            Assert.Equal({"0018C0"}, Sent(Sub() instruments.Text = "024 Acoustic guitar (nylon)"))
            Assert.Empty(Sent(Sub() instruments.Text = "024 Acoustic guitar"))
            Assert.Equal({"0018C0", "0018C0", "7F2290"}, Press(form, 1))
            ' A typed key does not leave free text in the box, because the last chosen instrument
            ' comes back.
            Raise(instruments, "OnKeyUp", New KeyEventArgs(Keys.A))
            Assert.Equal("024 Acoustic guitar (nylon)", instruments.Text)
        End Using
    End Sub

    <Fact>
    Sub Chord_PlaysAndShowsTheChordBuiltOnTheKey()
        Using form = Open()
            Field(Of ComboBox)(form, "_ChordsComboBox").Text = "M"
            ' Chord "M" adds 4 and 7 semitones to the key's note, giving 34, 38 and 41. A program
            ' change goes before each note-on, and keys 1, 5 and 8 light up.
            Assert.Equal({"0000C0", "0000C0", "7F2290", "0000C0", "7F2690", "0000C0", "7F2990"}, Press(form, 1))
            Assert.All({1, 5, 8}, Sub(k) Assert.Equal(Color.Gray, Key(form, k).BackColor))
            Assert.Equal("O Seu Acorde :  DÓ ... MI ... SOL ... ", Field(Of TextBox)(form, "_txtInfoChords").Text)
            ' Releasing only the root key stops the whole chord, in the order it was played.
            Assert.Equal({"002280", "002680", "002980"}, Release(form, 1))
            Assert.All({1, 5, 8}, Sub(k) Assert.Equal(Color.White, Key(form, k).BackColor))
        End Using
    End Sub

    <Theory>
    <InlineData("", "_btnOpçãoSusEN", "#C", "Octaves")>
    <InlineData("", "_btnOpçãoBemEN", "bD", "Octaves")>
    <InlineData("en-US", "_btnOpçãoSusPT", "#DÓ", "Oitavas")>
    <InlineData("en-US", "_btnOpçãoBemPT", "bRÉ", "Oitavas")>
    Sub NoteNames_RelabelTheKeysAndCaptions(culture As String, button As String, key2 As String, octaves As String)
        Using form = Open(culture)
            Field(Of Button)(form, button).PerformClick()
            Assert.Equal(key2, Key(form, 2).Text)
            ' Key 50 lies 48 keys (four octaves) above key 2, so both carry the same name.
            Assert.Equal(key2, Key(form, 50).Text)
            Assert.Equal(octaves, Field(Of Label)(form, "InfoOctavas").Text)
        End Using
    End Sub

    <Fact>
    Sub Code_ShowsTheProgramsCodeUntilADoubleClick()
        Using form = Open()
            Dim info = Field(Of TextBox)(form, "_txtInfoChords")
            Field(Of Button)(form, "_btnCode").PerformClick()
            Assert.True(info.Multiline)
            Assert.Equal(ScrollBars.Vertical, info.ScrollBars)
            ' The path climbs from the test output directory to the source tree, so this test
            ' depends on the repository layout.
            Assert.Equal(IO.File.ReadAllText(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../../src/Form1.vb")), info.Text)
            Raise(info, "OnDoubleClick", EventArgs.Empty)
            Assert.False(info.Multiline)
            ' Double-click returns the box to a single line and puts back the chord caption with
            ' no notes.
            Assert.Equal("O Seu Acorde :   ", info.Text)
        End Using
    End Sub

    <Fact>
    Sub Drag_ReleasesTheHeldKeyAndPlaysTheKeyUnderTheCursor()
        Using form = Open()
            Dim mouse = GetType(Form1).Assembly.GetType("Acordes_Musicais.MouseEventsAcordes")
            ' The pointer is placed inside key 1 before the down event, so the mouse hook finds
            ' that key under the cursor.
            MovePointer(Key(form, 1), 16, 150)
            Dim played = Sent(Sub()
                                  mouse.GetMethod("EventoDownAcordes").Invoke(Nothing, Nothing)
                                  Pump()
                                  MovePointer(Key(form, 3), 16, 150)
                                  Pump()
                                  mouse.GetMethod("EventoUpAcordes").Invoke(Nothing, Nothing)
                                  Pump()
                              End Sub)
            ' Key 1 (0x22) is released before key 3 (0x24, 36) plays, and the up event then
            ' releases key 3.
            Assert.Equal({"0000C0", "0000C0", "7F2290", "002280", "0000C0", "0000C0", "7F2490", "002480"}, played)
        End Using
    End Sub

End Class
