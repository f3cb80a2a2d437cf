''' <summary>
''' A Windows Forms window that drives the avrdude command-line tool with the usbtiny programmer to
''' read the device signature, flash an Intel HEX file, and read or write fuse and lock bytes. Load
''' fills the part list from partlist.txt and restores the last HEX file and part from My.Settings.
''' Each button handler builds an avrdude argument string from aktpartnam and the form fields,
''' starts the process hidden, and reads one redirected stream a character at a time. It shows
''' selected lines in consolenoutput and advances progressbar1 on '#' characters. Any runtime error
''' after On Error jumps to the handler's Fehler_aufgetreten label, which prints an error text.
''' </summary>
Public Class USBtiny
    Private progname As String
    Private arg As String
    Private comport As String
    ''' <summary>
    ''' Starts from the saved setting; Load reloads it, and the HEX-file handlers overwrite it from
    ''' datnamfeld.
    ''' </summary>
    Private hexfile As String = My.Settings.hexfilesetting
    ''' <summary>
    ''' Parallel to partselect.Items: slot i holds the short name passed to avrdude's -p for the
    ''' part shown at list index i. Its 401 slots (0 to 400) bound how many lines partlist.txt may
    ''' hold.
    ''' </summary>
    Private shortpartname(400) As String
    ''' <summary>
    ''' The text consolenoutput had at load time; every run resets the console to it before writing
    ''' new output.
    ''' </summary>
    Private orgfeldtext As String
    Private aktpartnam As String = My.Settings.partnamsetting
    Private pathstring As String = My.Settings.pathsetting
    ''' <summary>
    ''' Shows the PATH variable, which decides where the bare program name avrdude.exe set in Load
    ''' is found.
    ''' </summary>
    Private Sub getenvironment()
        MsgBox("Die Umgebungsvariable PATH hat den folgenden Wert:" & vbCrLf & vbCrLf & Environ("PATH"), vbInformation, "Umgebungsvariable PATH")
    End Sub
    ''' <summary>
    ''' Puts the caret after the last character and scrolls it into view, so the newest avrdude
    ''' output stays visible.
    ''' </summary>
    Private Sub scrolltobottom()
        consolenoutput.SelectAll()
        consolenoutput.SelectionStart = consolenoutput.Text.Length
        consolenoutput.ScrollToCaret()
        consolenoutput.DeselectAll()
    End Sub
    Private Sub sigbutton_Click(sender As Object, e As EventArgs) Handles sigbutton.Click
        Dim sr As System.IO.StreamReader
        Dim ausgabe As String
        Dim fehler As String
        Dim z As String
        Dim zz As String
        '7 Fuer Devicesignature:

        Dim p As New Process()
        hexfile = datnamfeld.Text
        ' With no -U operation, avrdude only connects and reports the device, so the run shows the
        ' signature line.
        arg = "-c usbtiny -p " + aktpartnam
        p.StartInfo.FileName = progname
        p.StartInfo.Arguments = arg
        p.StartInfo.UseShellExecute = False
        p.StartInfo.RedirectStandardError = True
        p.StartInfo.RedirectStandardInput = False
        p.StartInfo.CreateNoWindow = True
        ' From here on, any runtime error (process start failure, a Substring on a short line)
        ' jumps to Fehler_aufgetreten.
        On Error GoTo Fehler_aufgetreten
        p.Start()
        progressbar1.Minimum = 1
        progressbar1.Maximum = 45
        progressbar1.Value = 1
        progressbar1.Step = 1
        progressbar1.ForeColor = Color.Blue
        ' Counts '#' characters (code 35) from avrdude's progress bars; it drives the bar and the
        ' success test below.
        Dim prozentvortschritt As Integer = 0
        consolenoutput.Text = orgfeldtext
        consolenoutput.Refresh()
        sr = p.StandardError
        consolenoutput.Refresh()
        zz = ""
        ausgabe = "AVR-Controller nicht gefunden"
        fehler = "Flashvorgang abgebrochen"
        Dim beginn As Integer = 1
        ' z is a String holding the numeric code from Read. The comparisons below convert it back
        ' to a number, and Chr turns it into a character. Read gives -1 at end of stream, which
        ' ends the loop.
        z = sr.Read()
        While z > 0
            If z <> 10 And z <> 13 Then
                zz = zz & Chr(z)
            ElseIf z = 13 Then
                ' beginn starts at 1 and rises at each carriage return, so it equals the number of
                ' the line just finished plus one.
                beginn += 1
                If beginn = 7 Then
                    ' On the sixth output line (beginn = 7), everything from character 13 onward
                    ' is shown. A line shorter than 13 characters throws and lands in the error
                    ' branch.
                    ausgabe = zz.Substring(13, zz.Length - 13)
                    consolenoutput.AppendText(ausgabe & vbCrLf)
                    consolenoutput.Refresh()
                End If
                zz = beginn & zz & vbCrLf
                zz = ""
            End If
            If z = 10 Then
                scrolltobottom()
            ElseIf z = 35 Then
                prozentvortschritt += 1
                ' The first 50 '#' characters do not move the bar; each later one steps it by 1.
                ' From 1 to a maximum of 45, 44 further '#' fill it, and PerformStep stops at the
                ' maximum.
                If prozentvortschritt > 50 Then
                    progressbar1.PerformStep()
                    progressbar1.Focus()
                End If
            End If
            z = sr.Read
        End While
        p.WaitForExit()
        ' Fewer than 8 '#' characters is treated as a failed run. Control then falls through into
        ' the error label, which is reached by both exceptions and this case.
        If prozentvortschritt >= 8 Then
            scrolltobottom()
            progressbar1.Value = 1
            consolenoutput.AppendText(" ")
            Return
        End If
Fehler_aufgetreten:
        consolenoutput.AppendText(vbCrLf & "FEHLER" & vbCrLf & vbCrLf)
        consolenoutput.AppendText("USBtiny-Gerät oder kein Controller gefunden" & vbCrLf)
    End Sub
    Private Sub writefusebutton_Click(sender As Object, e As EventArgs) Handles writefusebutton.Click
        Dim sr As System.IO.StreamReader
        Dim ausgabe As String
        Dim hilfs As String
        Dim fehler As String
        Dim prozentvortschritt As Integer
        Dim z As String
        Dim zz As String

        Dim p As New Process()
        ' Asks for confirmation first, because wrong fuse values can leave the controller
        ' unreachable over ISP; choosing No returns before any process is started.
        Dim Nachricht As String = "Das Schreiben der Fuses kann bei falsch gesetzten" & vbCrLf & "Einstellungen dazu führen, dass der Controller" & vbCrLf & _
            "mittels USBtinyISP nicht mehr geflasht werden kann" & vbCrLf & vbCrLf & "Wollen Sie die Fusebits wirklich schreiben ?"
        Dim Dialogtitel As String = "Warnung: Fuses sollen geschrieben werden"
        Dim antwort As DialogResult

        ' Display a dialog box allowing yes/no
        antwort = MessageBox.Show(Nachricht, Dialogtitel, MessageBoxButtons.YesNo, MessageBoxIcon.Question)
        If antwort = System.Windows.Forms.DialogResult.No Then
            Return
        End If
        hexfile = datnamfeld.Text
        ' Each checked box adds one quoted -U memory:w:0xVALUE:m operation, where m is avrdude's
        ' immediate mode. Double quotes are stripped from the field text so they cannot end the
        ' quoted argument early. Example: lofusefeld "E2" gives -U "lfuse:w:0xe2:m".
        arg = "-c usbtiny -p " + aktpartnam + " "
        If locheck.Checked = True Then
            hilfs = lofusefeld.Text
            hilfs = hilfs.ToLower()
            arg += "-U ""lfuse:w:0x" & hilfs.Replace("""", "") & ":m"" "
        End If
        If hicheck.Checked = True Then
            hilfs = hfusefeld.Text
            hilfs = hilfs.ToLower
            arg += "-U ""hfuse:w:0x" & hilfs.Replace("""", "") & ":m"" "
        End If
        If excheck.Checked = True Then
            hilfs = efusefeld.Text
            hilfs = hilfs.ToLower
            arg += "-U ""efuse:w:0x" & hilfs.Replace("""", "") & ":m"" "
        End If
        If lockcheck.Checked = True Then
            hilfs = lockfusefeld.Text
            hilfs = hilfs.ToLower
            arg += "-U ""lock:w:0x" & hilfs.Replace("""", "") & ":m"" "
        End If

        p.StartInfo.FileName = progname
        p.StartInfo.Arguments = arg
        p.StartInfo.UseShellExecute = False
        p.StartInfo.RedirectStandardError = True
        p.StartInfo.RedirectStandardInput = False
        p.StartInfo.CreateNoWindow = True
        On Error GoTo Fehler_aufgetreten
        p.Start()
        progressbar1.Minimum = 1
        progressbar1.Maximum = 45
        progressbar1.Value = 1
        progressbar1.Step = 1
        progressbar1.ForeColor = Color.Blue
        prozentvortschritt = 0
        consolenoutput.Text = orgfeldtext
        consolenoutput.AppendText("Schreibe gewählte Fuses" & vbCrLf)
        consolenoutput.Refresh()
        sr = p.StandardError
        consolenoutput.Refresh()
        zz = ""
        ausgabe = "AVR-Controller nicht gefunden"
        fehler = "Flashvorgang abgebrochen"
        Dim beginn As Integer = 1
        z = sr.Read()
        While z > 0
            If z <> 10 And z <> 13 Then
                zz = zz & Chr(z)
            ElseIf z = 13 Then
                beginn += 1
                If beginn = 7 Then
                    ausgabe = zz.Substring(13, zz.Length - 13)
                    consolenoutput.AppendText(ausgabe & vbCrLf)
                    consolenoutput.Refresh()
                End If
                zz = beginn & zz & vbCrLf
                zz = ""
            End If
            If z = 10 Then
                scrolltobottom()
            ElseIf z = 35 Then
                prozentvortschritt += 1
                If prozentvortschritt > 50 Then
                    progressbar1.PerformStep()
                    progressbar1.Focus()
                End If
            End If
            z = sr.Read
        End While
        p.WaitForExit()
        scrolltobottom()
        progressbar1.Value = 1
        ' Success here needs both at least 8 '#' characters and exit code 0; anything else falls
        ' through to the error text.
        If prozentvortschritt >= 8 And p.ExitCode = 0 Then
            consolenoutput.AppendText(vbCrLf & "Fuses gesetzt" & vbCrLf & vbCrLf)
            consolenoutput.Refresh()
            consolenoutput.AppendText(" ")
            Return
        End If

Fehler_aufgetreten:
        consolenoutput.AppendText(vbCrLf & "FEHLER" & vbCrLf & vbCrLf)
        consolenoutput.AppendText("USBtiny-Gerät oder kein Controller gefunden" & vbCrLf)

    End Sub
    Private Sub readfusebutton_Click(sender As Object, e As EventArgs) Handles readfusebutton.Click
        Dim sr As System.IO.StreamReader
        Dim ausgabe As String
        Dim fehler As String
        Dim prozentvortschritt As Integer
        Dim z As String
        Dim zz As String

        Dim p As New Process()
        hexfile = datnamfeld.Text
        ' The four fields are cleared first, so a value only appears if avrdude prints the
        ' matching line in this run.
        lofusefeld.Text = ""
        hfusefeld.Text = ""
        efusefeld.Text = ""
        lockfusefeld.Text = ""
        ' Each :r:-:h operation writes the byte in hex to standard output, one line per memory, in
        ' the order lfuse, hfuse, efuse, lock. That order is what the Select Case below relies on.
        arg = "-c usbtiny -p " + aktpartnam + " -U lfuse:r:-:h -U hfuse:r:-:h -U efuse:r:-:h -U lock:r:-:h"
        p.StartInfo.FileName = progname
        p.StartInfo.Arguments = arg
        p.StartInfo.UseShellExecute = False
        p.StartInfo.RedirectStandardError = False
        ' Unlike the other handlers, this one reads standard output, where the values go, and
        ' leaves standard error unredirected.
        p.StartInfo.RedirectStandardOutput = True
        p.StartInfo.RedirectStandardInput = False
        p.StartInfo.CreateNoWindow = True
        On Error GoTo Fehler_aufgetreten
        p.Start()
        progressbar1.Minimum = 1
        progressbar1.Maximum = 45
        progressbar1.Value = 1
        progressbar1.Step = 1
        progressbar1.ForeColor = Color.Blue
        prozentvortschritt = 0
        consolenoutput.Text = orgfeldtext
        consolenoutput.Refresh()
        sr = p.StandardOutput
        consolenoutput.Refresh()
        zz = ""
        ausgabe = "AVR-Controller nicht gefunden"
        fehler = "Flashvorgang abgebrochen"
        Dim beginn As Integer = 1
        z = sr.Read()
        While z > 0
            If z <> 10 And z <> 13 Then
                zz = zz & Chr(z)
            ElseIf z = 13 Then
                beginn += 1
                ' Drops the first two characters (the 0x prefix), uppercases the rest and pads to
                ' two digits. Example: "0x1" becomes "01", "0xe2" becomes "E2". A line shorter
                ' than two characters throws and lands in the error branch.
                zz = zz.Remove(0, 2)
                zz = zz.ToUpper
                If zz.Length < 2 Then
                    zz = "0" & zz
                End If
                Select Case beginn
                    Case 2
                        lofusefeld.Text = zz
                        zz = "Lo-Fuse: " & zz
                    Case 3
                        hfusefeld.Text = zz
                        zz = "Hi-Fuse: " & zz
                    Case 4
                        efusefeld.Text = zz
                        zz = "E-Fuse: " & zz
                    Case 5
                        lockfusefeld.Text = zz
                        zz = "Lockbits: " & zz
                End Select
                zz = zz & "h" & vbCrLf
                consolenoutput.AppendText(zz)
                zz = ""
            End If
            If z = 10 Then
                scrolltobottom()
            ElseIf z = 35 Then
                prozentvortschritt += 1
                If prozentvortschritt > 50 Then
                    progressbar1.PerformStep()
                    progressbar1.Focus()
                End If
            End If
            z = sr.Read
        End While
        p.WaitForExit()
        scrolltobottom()
        progressbar1.Value = 1
        consolenoutput.AppendText(" ")
        ' beginn below 2 means no line ended with a carriage return, so no value was read; the
        ' error text is shown without jumping to the label.
        If beginn < 2 Then
            consolenoutput.AppendText(vbCrLf & "FEHLER" & vbCrLf)
            consolenoutput.AppendText("Falscher AVR Controller gewählt" & vbCrLf)
        End If
        Return

Fehler_aufgetreten:
        consolenoutput.AppendText(vbCrLf & "FEHLER" & vbCrLf & vbCrLf)
        consolenoutput.AppendText("USBtiny-Gerät oder kein Controller gefunden" & vbCrLf)

    End Sub

    Private Sub StartProg()
        Dim sr As System.IO.StreamReader
        Dim ausgabe As String
        Dim fehler As String
        Dim stzk As Integer
        Dim prozentvortschritt As Integer
        Dim pos As Integer
        Dim Fullstring As String
        Dim z As String
        Dim zz As String
        ' avrdude.exe macht z ein CR und z+1 ein LF 
        '7 Fuer Devicesignature:

        Dim p As New Process()
        hexfile = datnamfeld.Text
        ' -V skips verification after writing, and flash:w:file:i writes the file to flash as
        ' Intel HEX. The path is quoted so spaces in it stay one argument.
        arg = "-c usbtiny -p " + aktpartnam + " -V -U ""flash:w:" + hexfile + ":i"""
        p.StartInfo.FileName = progname
        p.StartInfo.Arguments = arg
        p.StartInfo.UseShellExecute = False
        p.StartInfo.RedirectStandardError = True
        p.StartInfo.RedirectStandardInput = False
        p.StartInfo.CreateNoWindow = True
        On Error GoTo Fehler_aufgetreten
        p.Start()
        progressbar1.Minimum = 1
        progressbar1.Maximum = 45
        progressbar1.Value = 1
        progressbar1.Step = 1
        progressbar1.ForeColor = Color.Blue
        prozentvortschritt = 0
        consolenoutput.Text = orgfeldtext
        consolenoutput.Refresh()
        sr = p.StandardError
        consolenoutput.Refresh()
        zz = ""
        ausgabe = "AVR-Controller nicht gefunden"
        fehler = "Flashvorgang abgebrochen"
        Dim beginn As Integer = 1
        z = sr.Read()
        While z > 0
            If z <> 10 And z <> 13 Then
                zz = zz & Chr(z)
            ElseIf z = 13 Then
                beginn += 1
                If beginn = 7 Then
                    ausgabe = zz.Substring(13, zz.Length - 13)
                    consolenoutput.AppendText(ausgabe & vbCrLf)
                    consolenoutput.Refresh()
                End If
                ' On the eleventh output line, the byte count is the text from character 28 up to
                ' the first "b". If no "b" is present, IndexOf returns -1 and Remove throws into
                ' the error branch.
                If beginn = 12 Then
                    Fullstring = zz.Substring(28, zz.Length - 28)
                    stzk = Fullstring.Length
                    pos = Fullstring.IndexOf("b")
                    Fullstring = Fullstring.Remove(pos)
                    Fullstring = "Bytes zu flashen: " & Fullstring
                    consolenoutput.AppendText(Fullstring & vbCrLf)
                    consolenoutput.Refresh()
                End If
                ' On the fifteenth output line, the flashed count is the text from character 13 up
                ' to "by". The same -1 case throws.
                If beginn = 16 Then
                    Fullstring = zz.Remove(0, 13)
                    pos = Fullstring.IndexOf("by")
                    Fullstring = Fullstring.Remove(pos)
                    Fullstring = "Geflashte Bytes: " & Fullstring
                    consolenoutput.AppendText(Fullstring & vbCrLf)
                    consolenoutput.Refresh()
                End If

                zz = beginn & zz & vbCrLf
                zz = ""
            End If
            If z = 10 Then
                scrolltobottom()
            ElseIf z = 35 Then
                prozentvortschritt += 1
                If prozentvortschritt > 50 Then
                    progressbar1.PerformStep()
                    progressbar1.Focus()
                End If
            End If
            z = sr.Read
        End While
        p.WaitForExit()
        ' Printed whenever the stream ends without an exception; the exit code is not checked
        ' here.
        consolenoutput.AppendText("Flashvorgang beendet..." & vbCrLf)
        consolenoutput.Refresh()
        scrolltobottom()
        progressbar1.Value = 1

        consolenoutput.AppendText(" ")
        Return

Fehler_aufgetreten:
        consolenoutput.AppendText(vbCrLf & "FEHLER" & vbCrLf & vbCrLf)
        consolenoutput.AppendText("Entweder falschen Controller ausgewählt oder" & vbCrLf)
        consolenoutput.AppendText("keine Hex-Datei angegeben" & vbCrLf)

    End Sub
    Private Sub startavrdudebutton_Click(sender As Object, e As EventArgs) Handles startavrdudebutton.Click
        ' The button only delegates, so StartProg holds the whole flash sequence.
        StartProg()

    End Sub

    Private Sub Hexbutton_Click(sender As Object, e As EventArgs) Handles Hexbutton.Click
        Dim openFD As OpenFileDialog = New OpenFileDialog

        openFD.InitialDirectory = ""
        openFD.Filter = "HEX files (*.HEX)|*.hex|HEX files (*.IHX)|*.ihx|All files (*.*)|*.*"
        openFD.FilterIndex = 1
        openFD.RestoreDirectory = True
        ' The field is cleared before the dialog, so Cancel leaves it empty, and that empty name
        ' is stored in the settings.
        datnamfeld.Text = ""
        If openFD.ShowDialog() = DialogResult.OK Then
            datnamfeld.Text = openFD.FileName
        End If
        hexfile = datnamfeld.Text
        My.Settings.hexfilesetting = hexfile
        My.Settings.Save()

    End Sub
    Private Sub partselect_SelectedIndexChanged(sender As Object, e As EventArgs) Handles partselect.SelectedIndexChanged
        Dim aktstring As String
        Dim selectedpartindex As Integer
        aktstring = partselect.SelectedItem.ToString
        selectedpartindex = partselect.SelectedIndex
        ' SelectedIndex addresses the parallel shortpartname array. This is valid because Load
        ' added items and names in the same order.
        aktpartnam = shortpartname(selectedpartindex)
        My.Settings.partnamsetting = aktpartnam
        arg = "-c usbtiny -p " + aktpartnam + " -U flash:w:" + hexfile + ":i"
        My.Settings.Save()

    End Sub
    Private Sub topcheckbox_CheckedChanged(sender As Object, e As EventArgs) Handles topcheckbox.CheckedChanged
        Me.TopMost = topcheckbox.Checked
    End Sub

    Private Sub USBtiny_Load(sender As Object, e As EventArgs) Handles Me.Load
        Dim seperators(0) As Char
        seperators(0) = Chr(32)

        Dim allstring(), filestring As String
        Dim MyFileName As String
        Dim seperatoptions As StringSplitOptions
        Dim linestring As String
        Dim zaehler As Integer
        MyFileName = "partlist.txt"
        seperatoptions = Nothing
        ' Captured before anything else writes to the console, so it keeps the designer text used
        ' as the reset value.
        orgfeldtext = consolenoutput.Text

        zaehler = 0
        filestring = System.Windows.Forms.Application.StartupPath
        MyFileName = filestring & "\" & MyFileName

        progname = "c:\avr\bin\avrdude.exe"
        ' Overrides the full path just above; the bare name is resolved through PATH when the
        ' process starts.
        progname = "avrdude.exe"
        ' reload persistent settings
        My.Settings.Reload()
        hexfile = My.Settings.hexfilesetting
        datnamfeld.Text = hexfile
        aktpartnam = My.Settings.partnamsetting
        ' Each line of partlist.txt is split on spaces, ignoring repeats. Field 0 is the display
        ' name for partselect, and field 1 goes into shortpartname at the same index. A line with
        ' fewer than two fields throws, and Load has no error label.
        Using x = System.IO.File.OpenText(MyFileName)
            ' The first line is read outside the loop, so a file whose first line is blank or
            ' missing throws here.
            linestring = x.ReadLine()
            allstring = linestring.Split(seperators, StringSplitOptions.RemoveEmptyEntries)
            shortpartname(zaehler) = allstring(1)
            zaehler += 1
            partselect.Items.Add(allstring(0))
            While linestring IsNot Nothing
                linestring = x.ReadLine
                ' At end of file ReadLine returns Nothing, which VB compares as equal to "", so
                ' both that final read and blank lines are skipped.
                If linestring <> "" Then
                    allstring = linestring.Split(seperators, StringSplitOptions.RemoveEmptyEntries)
                    shortpartname(zaehler) = allstring(1)
                    zaehler += 1
                    partselect.Items.Add(allstring(0))
                End If
            End While
            x.Close()
        End Using

    End Sub
End Class
