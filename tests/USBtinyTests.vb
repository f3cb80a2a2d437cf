Imports System.Reflection

' Drives the real USBtiny form: each test opens it as the program does and works its controls,
' so that the form's own handlers run. avrdude.exe is the stand-in from stubs/, found on PATH.
Public Class USBtinyTests
    Implements IDisposable

    ''' <summary>
    ''' One shared settings object serves all tests, and what it saves persists between them: tests
    ''' Save values before opening the form, and Reload afterwards to see what the form itself
    ''' saved.
    ''' </summary>
    Private Shared ReadOnly Settings As Global.avrdudecaller.My.MySettings = Global.avrdudecaller.My.MySettings.Default

    ''' <summary>
    ''' Runs once before the first test. It puts the folder named by the assembly's StubFolder
    ''' metadata at the front of PATH, so the avrdude.exe that the form starts is found there first.
    ''' </summary>
    Shared Sub New()
        ' First throws if the assembly carries no StubFolder metadata. GetFullPath resolves a
        ' relative folder against the current working directory.
        Dim stub = GetType(USBtinyTests).Assembly.GetCustomAttributes(Of AssemblyMetadataAttribute)().First(Function(a) a.Key = "StubFolder").Value
        Environment.SetEnvironmentVariable("PATH", Path.GetFullPath(stub) & Path.PathSeparator & Environment.GetEnvironmentVariable("PATH"))
        ' Setting the variable to Nothing removes it, and the avrdude.exe processes started later
        ' inherit that, so they take their default chip, m328p.
        Environment.SetEnvironmentVariable("USBTINY_CHIP", Nothing)
    End Sub

    ' The form reads partlist.txt beside the running executable, which here is the test host.
    Private ReadOnly PartList As String = Path.Combine(Application.StartupPath, "partlist.txt")

    ''' <summary>
    ''' xUnit builds a new instance for each test, so every test gets a fresh copy of partlist.txt,
    ''' overwriting any file already there; Dispose removes it again.
    ''' </summary>
    Sub New()
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "partlist.txt"), PartList, True)
    End Sub

    Sub Dispose() Implements IDisposable.Dispose
        File.Delete(PartList)
    End Sub

    ''' <summary>
    ''' Show raises the form's Load handler, and DoEvents processes pending messages, before the
    ''' test touches any control.
    ''' </summary>
    Private Shared Function OpenForm() As USBtiny
        Dim form As New USBtiny()
        form.Show()
        Application.DoEvents()
        Return form
    End Function

    ''' <summary>
    ''' Setting SelectedIndex raises SelectedIndexChanged, so the form's own handler runs. A name
    ''' not in the list gives IndexOf -1, which clears the selection.
    ''' </summary>
    Private Shared Sub Choose(form As USBtiny, shownName As String)
        form.partselect.SelectedIndex = form.partselect.Items.IndexOf(shownName)
    End Sub

    ' Runs act on the first open form that matches, from a timer of this thread, so that it
    ' also reaches a modal dialog while the dialog's own loop runs.
    Private Shared Sub WhenOpen(match As Func(Of Form, Boolean), act As Action(Of Form))
        ' A WinForms timer ticks on this thread's message loop, so it still fires while
        ' PerformClick is blocked inside a dialog's modal loop.
        Dim timer As New Timer With {.Interval = 100}
        AddHandler timer.Tick,
            Sub()
                Dim found = Application.OpenForms.Cast(Of Form)().FirstOrDefault(match)
                If found Is Nothing Then Return
                ' The timer stops before act runs, so act runs once even if it blocks or opens
                ' another loop while more ticks are due.
                timer.Stop()
                act(found)
            End Sub
        timer.Start()
    End Sub

    ''' <summary>
    ''' Yields every control in depth-first pre-order, each one before its children; for a dialog
    ''' whose panel holds a button, that gives the panel, then the button.
    ''' </summary>
    Private Shared Function Controls(parent As Control) As IEnumerable(Of Control)
        Return parent.Controls.Cast(Of Control)().SelectMany(Function(c) {c}.Concat(Controls(c)))
    End Function

    Private Shared Sub ClickButton(dialog As Form, text As String)
        ' Dropping "&" lets a caption with a mnemonic such as "&Yes" match "Yes". First throws
        ' when no button matches.
        Controls(dialog).OfType(Of Button)().First(Function(b) b.Text.Replace("&", "") = text).PerformClick()
    End Sub

    ' Clicks Write and answers the warning with Yes.
    Private Shared Sub WriteFusesAnsweringYes(form As USBtiny)
        ' The answer is registered before the click because the click blocks until the warning
        ' closes. The title must match exactly.
        WhenOpen(Function(f) f.Text = "Warnung: Fuses sollen geschrieben werden", Sub(dialog) ClickButton(dialog, "Yes"))
        form.writefusebutton.PerformClick()
    End Sub

    <Fact>
    Sub StartOpensTheWindowWithThePartListAndTheSavedChoices()
        Settings.hexfilesetting = "/tmp/last.hex"
        Settings.comsetting = "ATtiny85"
        Settings.partnamsetting = "t85"
        Settings.Save()
        Dim items As String() = Nothing, hexShown = "", partShown = "", banner = ""
        ' Registered before Run, because Run blocks in the message loop until the main form
        ' closes. The values are copied out here and asserted only after Run returns.
        WhenOpen(Function(f) TypeOf f Is USBtiny,
                 Sub(f)
                     Dim form = DirectCast(f, USBtiny)
                     items = form.partselect.Items.Cast(Of String)().ToArray()
                     hexShown = form.datnamfeld.Text
                     partShown = form.partselect.Text
                     banner = form.consolenoutput.Text
                     form.Close()
                 End Sub)
        ' Starts the application framework as the program does, so the form is created with the
        ' settings saved above.
        Call New Global.avrdudecaller.My.MyApplication().Run(New String() {})

        Dim lines = File.ReadAllLines(PartList)
        ' Each list item must be the first space-separated word of its partlist line; a line such
        ' as "ATtiny85 t85" would give "ATtiny85".
        Assert.Equal(lines.Select(Function(l) l.Split(" "c)(0)), items)
        Assert.Equal("/tmp/last.hex", hexShown)
        Assert.Equal("ATtiny85", partShown)
        Assert.StartsWith("AVRDUDE", banner)
    End Sub

    <Fact>
    Sub ChoosingAHexFileShowsAndSavesItsPath()
        ' GetTempFileName creates an empty file, so the Open dialog accepts the path.
        Dim hex = Path.GetTempFileName()
        Using form = OpenForm()
            WhenOpen(Function(f) TypeOf f IsNot USBtiny,
                     Sub(dialog)
                         ' The visible editable combo box is the dialog's file name box.
                         Controls(dialog).OfType(Of ComboBox)().First(Function(c) c.Visible AndAlso c.DropDownStyle = ComboBoxStyle.DropDown).Text = hex
                         ClickButton(dialog, "Open")
                     End Sub)
            form.Hexbutton.PerformClick()
            Assert.Equal(hex, form.datnamfeld.Text)
            Settings.Reload()
            Assert.Equal(hex, Settings.hexfilesetting)

            ' Cancelling is expected to clear both the field and the saved path.
            WhenOpen(Function(f) TypeOf f IsNot USBtiny, Sub(dialog) ClickButton(dialog, "Cancel"))
            form.Hexbutton.PerformClick()
            Assert.Equal("", form.datnamfeld.Text)
            Settings.Reload()
            Assert.Equal("", Settings.hexfilesetting)
        End Using
    End Sub

    <Fact>
    Sub ChoosingAPartSavesItsShortAndShownName()
        Using form = OpenForm()
            Choose(form, "ATtiny2313")
        End Using
        ' Reload rereads the stored values, which shows the form saved the choice and did not just
        ' hold it in memory.
        Settings.Reload()
        Assert.Equal("t2313", Settings.partnamsetting)
        Assert.Equal("ATtiny2313", Settings.comsetting)
    End Sub

    <Fact>
    Sub VordergrundSetsTopMost()
        Using form = OpenForm()
            ' Each change raises CheckedChanged. Starting from False makes the step to True a real
            ' change.
            form.topcheckbox.Checked = False
            Assert.False(form.TopMost)
            form.topcheckbox.Checked = True
            Assert.True(form.TopMost)
        End Using
    End Sub

    <Fact>
    Sub UploadFlashesTheHexFile()
        Dim hex = Path.GetTempFileName()
        ' 16 data bytes plus 4 give the 20 asserted below. Each record's bytes sum to a multiple
        ' of 256; for example the first sums to 0x88, and its checksum 0x78 brings it to 0x100.
        File.WriteAllLines(hex, {":10000000000102030405060708090A0B0C0D0E0F78", ":04001000AAAAAAAA44", ":00000001FF"})
        Using form = OpenForm()
            Choose(form, "ATmega328P")
            form.datnamfeld.Text = hex
            form.startavrdudebutton.PerformClick()
            Dim console = form.consolenoutput.Text
            Assert.Contains("Device signature = 0x1e950f", console)
            Assert.Contains("Bytes zu flashen: 20", console)
            Assert.Contains("Geflashte Bytes: 20", console)
            Assert.Contains("Flashvorgang beendet...", console)
            Assert.DoesNotContain("FEHLER", console)
        End Using
    End Sub

    <Fact>
    Sub UploadWithoutHexFileOrChipFails()
        Using form = OpenForm()
            Choose(form, "ATmega328P")
            ' An empty name must be refused with the form's own message.
            form.datnamfeld.Text = ""
            form.startavrdudebutton.PerformClick()
            Assert.Contains("FEHLER", form.consolenoutput.Text)
            Assert.Contains("keine Hex-Datei angegeben", form.consolenoutput.Text)

            ' With no chip, the sixth line that avrdude prints is blank.
            form.datnamfeld.Text = Path.GetTempFileName()
            ' A started process copies this environment, and "none" is no part id, so no chip
            ' answers. Finally restores the default for later tests even when the click throws.
            Environment.SetEnvironmentVariable("USBTINY_CHIP", "none")
            Try
                form.startavrdudebutton.PerformClick()
            Finally
                Environment.SetEnvironmentVariable("USBTINY_CHIP", Nothing)
            End Try
            Assert.Contains("FEHLER", form.consolenoutput.Text)
        End Using
    End Sub

    <Fact>
    Sub EveryActionWithoutAvrdudeOnPathFails()
        ' PATH is saved so that Finally can restore it. Narrowing it to the temp folder should
        ' leave the form's start of avrdude.exe with nothing to run.
        Dim searchPath = Environment.GetEnvironmentVariable("PATH")
        Using form = OpenForm()
            Choose(form, "ATmega328P")
            Environment.SetEnvironmentVariable("PATH", Path.GetTempPath())
            Try
                For Each act As Action In {Sub() form.startavrdudebutton.PerformClick(), Sub() form.sigbutton.PerformClick(),
                                           Sub() form.readfusebutton.PerformClick(), Sub() WriteFusesAnsweringYes(form)}
                    ' The console is cleared first, so each action's FEHLER is its own.
                    form.consolenoutput.Text = ""
                    act()
                    Assert.Contains("FEHLER", form.consolenoutput.Text)
                Next
            Finally
                Environment.SetEnvironmentVariable("PATH", searchPath)
            End Try
        End Using
    End Sub

    <Fact>
    Sub SignatureShowsTheChipsSignature()
        Using form = OpenForm()
            Choose(form, "ATmega328P")
            form.sigbutton.PerformClick()
            Assert.Contains("Device signature = 0x1e950f", form.consolenoutput.Text)
            Assert.DoesNotContain("FEHLER", form.consolenoutput.Text)
        End Using
    End Sub

    <Fact>
    Sub SignatureWithNoPartChosenFails()
        ' An empty short name is saved before the form opens, and no part is chosen afterwards.
        Settings.partnamsetting = ""
        Settings.Save()
        Using form = OpenForm()
            form.sigbutton.PerformClick()
            Assert.Contains("USBtiny-Gerät oder kein Controller gefunden", form.consolenoutput.Text)
        End Using
    End Sub

    <Fact>
    Sub ReadFusesFillsTheFields()
        Using form = OpenForm()
            Choose(form, "ATmega328P")
            form.readfusebutton.PerformClick()
            ' Fuse values persist in a file between runs, so only their form is checked: two
            ' uppercase hex digits.
            For Each field In {form.lofusefeld, form.hfusefeld, form.efusefeld, form.lockfusefeld}
                Assert.Matches("^[0-9A-F]{2}$", field.Text)
            Next
            Assert.Contains("Lo-Fuse: " & form.lofusefeld.Text & "h", form.consolenoutput.Text)
            Assert.Contains("Lockbits: " & form.lockfusefeld.Text & "h", form.consolenoutput.Text)
        End Using
    End Sub

    <Fact>
    Sub ReadFusesOfAnotherPartSaysWrongController()
        Using form = OpenForm()
            ' The chip stays m328p, so the ATtiny85 signature cannot match; the fields must stay
            ' empty.
            Choose(form, "ATtiny85")
            form.readfusebutton.PerformClick()
            Assert.Contains("Falscher AVR Controller gewählt", form.consolenoutput.Text)
            Assert.Equal("", form.lofusefeld.Text)
        End Using
    End Sub

    <Fact>
    Sub WrittenFusesAreReadBack()
        Using form = OpenForm()
            Choose(form, "ATmega328P")
            ' Only checked fuses are written. A lock value of "0" must come back as "00", two
            ' digits.
            form.locheck.Checked = True
            form.lofusefeld.Text = "E2"
            form.lockcheck.Checked = True
            form.lockfusefeld.Text = "0"
            WriteFusesAnsweringYes(form)
            Assert.Contains("Fuses gesetzt", form.consolenoutput.Text)

            form.readfusebutton.PerformClick()
            Assert.Equal("E2", form.lofusefeld.Text)
            Assert.Equal("00", form.lockfusefeld.Text)
        End Using
    End Sub

    <Fact>
    Sub WritingAnEmptyCheckedFuseOrToAnotherPartFails()
        Using form = OpenForm()
            Choose(form, "ATmega328P")
            ' The high fuse is checked but left empty, which must be refused before anything is
            ' written.
            form.hicheck.Checked = True
            form.hfusefeld.Text = ""
            WriteFusesAnsweringYes(form)
            Assert.Contains("FEHLER", form.consolenoutput.Text)
            Assert.DoesNotContain("Fuses gesetzt", form.consolenoutput.Text)

            form.hfusefeld.Text = "D9"
            ' The chip is still m328p, so the signature check fails before any fuse is written.
            Choose(form, "ATtiny85")
            WriteFusesAnsweringYes(form)
            Assert.Contains("FEHLER", form.consolenoutput.Text)
            Assert.DoesNotContain("Fuses gesetzt", form.consolenoutput.Text)
        End Using
    End Sub
End Class
