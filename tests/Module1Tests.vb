Public Class Module1Tests

    ' Runs Main as the program does. A timer on this thread ticks inside each message box's modal
    ' loop, reads the box's text and closes it; the texts come back in the order shown.
    Private Shared Function RunMain(ByVal Resource As String, Optional ByVal ResourceAfterFirstBox As String = Nothing) As List(Of String)
        Dim Texts As New List(Of String)
        Environment.SetEnvironmentVariable("N57XX_RESOURCE", Resource)
        Using Closer As New Timer With {.Interval = 100}
            AddHandler Closer.Tick,
                Sub()
                    For Each Box As Form In Application.OpenForms
                        Dim TextField = Box.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                        Texts.Add(CStr(TextField.GetValue(Box)))
                        Box.Close()
                        Environment.SetEnvironmentVariable("N57XX_RESOURCE", If(ResourceAfterFirstBox, Resource))
                        Exit For
                    Next
                End Sub
            Closer.Start()
            N57xxDCPwrExample_VBNet.Module1.Main()
        End Using
        Return Texts
    End Function

    <Fact>
    Public Sub MainShowsIdentityThenTheVoltageBeforeAndAfterTheTrigger()
        Dim Texts = RunMain("GPIB0::5::INSTR")

        Assert.Equal(2, Texts.Count)
        Assert.Contains("N5741A", Texts(0))
        Assert.Equal("Voltage value before the trigger = 3" & vbCrLf & "Voltage value after the trigger = 5", Texts(1))
    End Sub

    <Fact>
    Public Sub MainShowsTheFailureWhenNoSupplyAnswersAtTheResource()
        Dim Texts = RunMain("GPIB0::7::INSTR")

        Assert.Equal(1, Texts.Count)
        Assert.Contains("GPIB0::5::INSTR", Texts(0))
        ' Once it stops answering after connecting, the session is closed and the next run connects.
        Assert.Equal("No instrument answers at GPIB0::5::INSTR", RunMain("GPIB0::5::INSTR", "")(1))
        Assert.Equal(2, RunMain("GPIB0::5::INSTR").Count)
    End Sub

End Class
