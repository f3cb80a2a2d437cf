' STAND-IN for avrdude.exe with a USBtinyISP programmer and one AVR chip attached. Neither
' device is here, so this program simulates both for the calls that the USBtiny form makes:
' the device signature, an upload of an Intel hex file to flash, and reading and writing the
' fuse and lock bytes. The chip's part id comes from the environment variable USBTINY_CHIP
' (m328p when unset; an id that the part list lacks means no chip answers). Part descriptions
' and signatures come from avrdude.conf of Debian's avrdude package. The fuse and lock bytes
' are kept in chip-fuses.txt beside this program, 0xff until written. Messages go to standard
' error, fuse values read to standard output, every line ended by CR LF.
Module Avrdude
    Private Const ConfPath As String = "/etc/avrdude.conf"
    Private Const Prefix As String = "avrdude.exe: "
    Private Const Bar As String = " | ################################################## | 100% 0.00s"
    Private ReadOnly FuseNames As String() = {"lfuse", "hfuse", "efuse", "lock"}

    Private Class Part
        Public Desc As String = ""
        Public Signature As String = ""
        Public Parent As String = ""
    End Class

    Function Main(args As String()) As Integer
        Dim partId As String = ""
        Dim ops As New List(Of String)
        For i = 0 To args.Length - 2
            If args(i) = "-p" Then partId = args(i + 1)
            If args(i) = "-U" Then ops.Add(args(i + 1))
        Next
        Dim chipId = Environment.GetEnvironmentVariable("USBTINY_CHIP")
        If String.IsNullOrEmpty(chipId) Then chipId = "m328p"
        Dim parts = ReadParts()
        If Not parts.ContainsKey(partId) Then
            Return Fail(If(partId = "", "no AVR part given with -p", "AVR part """ & partId & """ is not in " & ConfPath))
        End If
        Dim part = parts(partId)

        ' Every -U is checked before the chip is touched.
        Dim fuses = ReadFuses()
        For Each op In ops
            Dim memory = Field(op, 0)
            Dim value As Integer
            If memory <> "flash" AndAlso Array.IndexOf(FuseNames, memory) < 0 Then
                Return Fail("memory """ & memory & """ is not supported here")
            End If
            If memory <> "flash" AndAlso Field(op, 1) = "w" AndAlso Not ParseByte(Field(op, 2), value) Then
                Return Fail("invalid byte value (" & Field(op, 2) & ") for " & memory)
            End If
        Next

        If Not parts.ContainsKey(chipId) Then
            ' No chip answers: the failed initialization is told over several lines.
            Say()
            Say(Prefix & "initialization failed, rc=-1")
            Say("             no chip answers on the USBtinyISP;")
            Say("             check the wiring and the target's power")
            Say()
            Say()
            Return Done(1)
        End If
        Dim chip = parts(chipId)
        Say()
        Say(Prefix & "AVR device initialized and ready to accept instructions")
        Say()
        Say("Reading" & Bar)
        Say()
        Say(Prefix & "Device signature = 0x" & chip.Signature)
        If part.Signature <> chip.Signature Then
            Say(Prefix & "expected signature for " & part.Desc & " is 0x" & part.Signature)
            Say("             check the chip, or choose the part that sits on the programmer")
            Say()
            Return Done(1)
        End If

        For Each op In ops
            Dim memory = Field(op, 0)
            Dim file = Field(op, 2)
            If memory = "flash" Then
                Say(Prefix & "NOTE: flash is written, so the chip is erased first")
                Say("             (-D would leave it unerased)")
                Say(Prefix & "erasing chip")
                Say(Prefix & "reading input file """ & file & """")
                Dim count As Integer
                Dim problem = ReadHex(file, count)
                If problem IsNot Nothing Then
                    Say(Prefix & problem)
                    Say(Prefix & "read from file '" & file & "' failed")
                    Say()
                    Return Done(1)
                End If
                Say(Prefix & "writing flash (" & count & " bytes):")
                Say()
                Say("Writing" & Bar)
                Say()
                Say(Prefix & count & " bytes of flash written")
                Say()
            ElseIf Field(op, 1) = "r" Then
                Say(Prefix & "reading " & memory & " memory:")
                Say()
                Say("Reading" & Bar)
                Say()
                Console.Out.Write("0x" & fuses(Array.IndexOf(FuseNames, memory)).ToString("x") & vbCrLf)
            Else
                ParseByte(file, fuses(Array.IndexOf(FuseNames, memory)))
                Say(Prefix & "writing " & memory & " (1 bytes):")
                Say()
                Say("Writing" & Bar)
                Say()
                Say(Prefix & "1 bytes of " & memory & " written")
                System.IO.File.WriteAllLines(FusePath(), Array.ConvertAll(fuses, Function(f) f.ToString("x2")))
            End If
        Next
        Return Done(0)
    End Function

    Private Sub Say(Optional line As String = "")
        Console.Error.Write(line & vbCrLf)
    End Sub

    Private Function Done(code As Integer) As Integer
        Say("avrdude.exe done.  Thank you.")
        Say()
        Return code
    End Function

    ' An error before the chip is touched: a short message, no progress bar.
    Private Function Fail(message As String) As Integer
        Say()
        Say(Prefix & message)
        Say()
        Return Done(1)
    End Function

    ' memory:mode:file:format; the file may hold colons itself.
    Private Function Field(op As String, index As Integer) As String
        Dim fields = op.Split(New Char() {":"c}, 3)
        If index < 2 Then Return If(fields.Length > index, fields(index), "")
        If fields.Length < 3 Then Return ""
        Dim last = fields(2).LastIndexOf(":"c)
        Return If(last < 0, fields(2), fields(2).Substring(0, last))
    End Function

    Private Function ParseByte(text As String, ByRef value As Integer) As Boolean
        Return text.StartsWith("0x") AndAlso
            Integer.TryParse(text.Substring(2), Globalization.NumberStyles.AllowHexSpecifier, Nothing, value) AndAlso value <= 255
    End Function

    Private Function FusePath() As String
        Return Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "chip-fuses.txt")
    End Function

    Private Function ReadFuses() As Integer()
        If Not System.IO.File.Exists(FusePath()) Then Return {255, 255, 255, 255}
        Return Array.ConvertAll(System.IO.File.ReadAllLines(FusePath()), Function(l) Convert.ToInt32(l, 16))
    End Function

    ' The part blocks of avrdude.conf by id; a part made from a parent takes its signature.
    Private Function ReadParts() As Dictionary(Of String, Part)
        Dim parts As New Dictionary(Of String, Part)
        Dim current As Part = Nothing
        For Each raw In System.IO.File.ReadAllLines(ConfPath)
            If raw.Length > 0 AndAlso Char.IsLetter(raw(0)) Then
                current = If(raw.StartsWith("part"), New Part(), Nothing)
                If current IsNot Nothing AndAlso raw.Split(""""c).Length > 1 Then current.Parent = raw.Split(""""c)(1)
            ElseIf current IsNot Nothing AndAlso raw.Contains("=") Then
                Dim key = raw.Substring(0, raw.IndexOf("="c)).Trim()
                Dim value = raw.Substring(raw.IndexOf("="c) + 1).Trim().TrimEnd(";"c).Trim(""""c)
                Select Case key
                    Case "desc" : current.Desc = value
                    Case "id" : parts(value) = current
                    Case "signature" : current.Signature = value.Replace("0x", "").Replace(" ", "").ToLower()
                End Select
            End If
        Next
        For Each p In parts.Values
            Dim ancestor = p
            While p.Signature = "" AndAlso parts.ContainsKey(ancestor.Parent)
                ancestor = parts(ancestor.Parent)
                p.Signature = ancestor.Signature
            End While
        Next
        Return parts
    End Function

    ' Counts the data bytes of an Intel hex file; returns what is wrong with it, or Nothing.
    Private Function ReadHex(file As String, ByRef count As Integer) As String
        Dim lines As String()
        Try
            lines = System.IO.File.ReadAllLines(file)
        Catch ex As Exception When TypeOf ex Is FileNotFoundException OrElse TypeOf ex Is DirectoryNotFoundException OrElse TypeOf ex Is ArgumentException
            Return "can't open input file " & file & ": No such file or directory"
        Catch ex As Exception
            Return "can't open input file " & file & ": " & ex.Message
        End Try
        count = 0
        For Each line In lines
            If line.Trim() = "" Then Continue For
            Dim record = RecordBytes(line.Trim())
            If record Is Nothing Then Return "input file " & file & " is no valid Intel hex"
            If record(3) = 1 Then Exit For
            If record(3) = 0 Then count += record(0)
        Next
        Return Nothing
    End Function

    ' The bytes of one record ":LLAAAATT<data>CC", or Nothing when its form or checksum is wrong.
    Private Function RecordBytes(line As String) As Byte()
        If Not line.StartsWith(":") OrElse line.Length < 11 OrElse line.Length Mod 2 = 0 Then Return Nothing
        Dim bytes(line.Length \ 2 - 1) As Byte
        Dim sum = 0
        For i = 0 To bytes.Length - 1
            If Not Byte.TryParse(line.Substring(1 + 2 * i, 2), Globalization.NumberStyles.AllowHexSpecifier, Nothing, bytes(i)) Then Return Nothing
            sum += bytes(i)
        Next
        If bytes.Length <> bytes(0) + 5 OrElse bytes(3) > 5 OrElse sum Mod 256 <> 0 Then Return Nothing
        Return bytes
    End Function
End Module
