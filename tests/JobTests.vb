''' <summary>One test a job of the program, through Form1 as the program starts it.</summary>
Public Class JobTests

    <Fact>
    Sub Start_OpensTheKeyboardAndTheMidiMapper()
        Using form = Open()
            Assert.StartsWith("Acordes Musicais  AcordesMusicais   Version 1.0.0 ", form.Text)
            Dim keys = Field(Of Label())(form, "lblTeclas").Skip(1)
            Assert.All(keys, Sub(k) Assert.Same(Field(Of Panel)(form, "FlPanel"), k.Parent))
            Assert.Equal(36, keys.Count(Function(k) k.BackColor = Color.White))
            Assert.Equal(25, keys.Count(Function(k) k.BackColor = Color.Black))
            Assert.Equal(Color.FromArgb(150, 150, 150), Field(Of Label())(form, "lblOctave")(1).BackColor)
            ' ChangeInstrument returns True when the send fails, as it does on any handle but Load's.
            Assert.False(form.ChangeInstrument(0))
        End Using
    End Sub

    <Fact>
    Sub Drag_ReleasesTheHeldKeyAndPlaysTheKeyUnderTheCursor()
        Using form = Open()
            Dim mouse = GetType(Form1).Assembly.GetType("Acordes_Musicais.MouseEventsAcordes")
            MovePointer(Key(form, 1), 16, 150)
            Dim played = Sent(Sub()
                                  mouse.GetMethod("EventoDownAcordes").Invoke(Nothing, Nothing)
                                  Pump()
                                  MovePointer(Key(form, 3), 16, 150)
                                  Pump()
                                  mouse.GetMethod("EventoUpAcordes").Invoke(Nothing, Nothing)
                                  Pump()
                              End Sub)
            Assert.Equal({"0000C0", "0000C0", "7F2290", "002280", "0000C0", "0000C0", "7F2490", "002480"}, played)
        End Using
    End Sub

End Class
