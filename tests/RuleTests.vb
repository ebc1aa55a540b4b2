''' <summary>The rules that those features rest on, where a fault could hide.</summary>
Public Class RuleTests

    <Theory>
    <InlineData("en-US", "Octaves", "Chords List", "#C")>
    <InlineData("pt-PT", "Oitavas", "Lista de Acordes", "#DÓ")>
    Sub Start_NamesTheNotesInTheLanguageOfTheCulture(culture As String, octaves As String, chords As String, key2 As String)
        ' Opening with a named culture sets the note language with no button click, while the
        ' NoteNames test reaches the other language by clicking.
        Using form = Open(culture)
            Assert.Equal(octaves, Field(Of Label)(form, "InfoOctavas").Text)
            Assert.Equal(chords, Field(Of Label)(form, "LblAcordesInfo").Text)
            Assert.Equal(key2, Key(form, 2).Text)
        End Using
    End Sub

    <Fact>
    Sub ChordBox_AKeyTypedBeforeAChoiceLeavesTheCueText()
        Using form = Open()
            Dim chords = Field(Of ComboBox)(form, "_ChordsComboBox")
            ' Before any chord is chosen, a typed key leaves the box showing its cue text.
            Raise(chords, "OnKeyUp", New KeyEventArgs(Keys.A))
            Assert.Equal("Chords List", chords.Text)
        End Using
    End Sub

    <Fact>
    Sub Chord_FourNoteChordsPlayTheirFourthNote()
        Using form = Open()
            Field(Of ComboBox)(form, "_ChordsComboBox").Text = "M6M"
            ' "M6M" adds note 0x2C (44), which is eleven semitones above 34, to the three notes of
            ' "M". Where keeps only the note-ons and drops the program changes.
            Assert.Equal({"7F2290", "7F2690", "7F2990", "7F2C90"}, Press(form, 1).Where(Function(m) m.EndsWith("90")))
        End Using
    End Sub

    <Fact>
    Sub Chord_AtTheTopKeyPlaysAndReleasesTheNotesPastTheKeyboard()
        Using form = Open()
            Field(Of ComboBox)(form, "_ChordsComboBox").Text = "M"
            ' Key 61 is note 0x5E (94), 60 above key 1. The third and fifth, 98 and 101, lie past
            ' the last key but are still played and released, and only key 61 turns gray.
            Assert.Equal({"7F5E90", "7F6290", "7F6590"}, Press(form, 61).Where(Function(m) m.EndsWith("90")))
            Assert.Equal(Color.Gray, Key(form, 61).BackColor)
            Assert.Equal({"005E80", "006280", "006580"}, Release(form, 61))
            Assert.Equal(Color.White, Key(form, 61).BackColor)
        End Using
    End Sub

End Class
