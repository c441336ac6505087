Imports System.Globalization
Imports Plug2Sync

''' <summary>
''' The program's start as My.Application does it: the main form is built, shown and loaded.
''' </summary>
Public Class StartTests

    ''' <summary>
    ''' The trial record sits under the user's application data; deleting it makes the next start a
    ''' first start.
    ''' </summary>
    Private Shared ReadOnly TrialRecord As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "JaldaRel.Licensing", "Plug2Sync.trial")

    <Fact>
    Public Sub TheMainWindowOpensWithItsSevenRowsAndTextsInTheTrial()
        File.Delete(TrialRecord)
        Dim form As FTMainForm = StartProgram()
        Try
            Assert.Equal(7, form.AllFolders.Items.Count)
            Assert.Equal("Plug2Sync", form.Text)
            Assert.Equal(FTMainForm.FTActivationState.Trial, form.GetActivationState())
            Assert.True(form.ActivateToolStripMenuItem.Enabled)
        Finally
            ShutDown(form)
        End Try
    End Sub

    <Fact>
    Public Sub TheTrialEndsFourteenDaysAfterTheFirstStart()
        File.Delete(TrialRecord)
        Dim form As FTMainForm = StartProgram()
        Try
            ' The record holds the start date as yyyy-MM-dd in the invariant culture; 13 days back
            ' is still the trial, 14 days back is expired, so the trial covers days 0 to 13.
            File.WriteAllText(TrialRecord, Date.Today.AddDays(-13).ToString("yyyy-MM-dd", CultureInfo.InvariantCulture))
            Assert.Equal(FTMainForm.FTActivationState.Trial, form.GetActivationState())
            File.WriteAllText(TrialRecord, Date.Today.AddDays(-14).ToString("yyyy-MM-dd", CultureInfo.InvariantCulture))
            Assert.Equal(FTMainForm.FTActivationState.Expired, form.GetActivationState())
        Finally
            File.Delete(TrialRecord)
            ShutDown(form)
        End Try
    End Sub

    <Fact>
    Public Sub GetStringReadsTheLanguageFileAndMarksAMissingKey()
        Assert.Equal("Plug2Sync", ModuleGetStrings.GetString("FTMainForm", "Me.Text"))
        ' A missing key yields the marker text instead of an error.
        Assert.Equal("<------->", ModuleGetStrings.GetString("FTMainForm", "NoSuchKey"))
    End Sub

End Class
