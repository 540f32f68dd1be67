Imports System.Windows.Forms
Imports M = StepViewer.Module1

''' <summary>
''' The viewer's start as the program runs it: the licence dialog Form2, with bin/ (and its
''' setting.dat) as working directory.
''' </summary>
Public Class LicenceDialogTests
    ''' <summary>
    ''' Shows Form2 from bin/. The folder of the day-count file exists on every Windows; it is made
    ''' here from the file name the dialog itself puts together (qkl, qb12).
    ''' </summary>
    Private Shared Function StartDialog() As Form2
        Directory.SetCurrentDirectory(BinDir)
        Dim f As New Form2()
        f.qkl()
        f.qb12()
        Directory.CreateDirectory(Path.GetDirectoryName(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) & M.mdate.Replace("\", "/")))
        f.Show()
        Return f
    End Function

    <Fact>
    Public Sub StartCountsTheDaysAndShowsThemInTheTitle()
        Using f = StartDialog()
            Dim tage = M.mku_testversion
            Assert.Equal(CLng((Date.Today - New Date(2023, 8, 20)).TotalDays), tage)
            Assert.Equal("Demo-Runtime " & tage & " of 50", f.Text)

            ' pixel_berechnen keeps first and last use after 80 blank lines of its file; the same day counts as 1.
            Dim zeilen = File.ReadAllLines(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) & M.mdate)
            Assert.Equal(CStr(Date.Today), zeilen(81))
            Dim datei = M.mdatediff_datei
            Assert.Equal(Math.Max(1L, DateDiff(DateInterval.Day, CDate(zeilen(80)), Date.Today)), datei)
            Dim genommen = M.itage_wird_genommen
            Assert.Equal(If(datei = M.mdatediff_reg, CInt(datei), -1), genommen)
            ' kblq: the days in blocks of kbl2 = 14, rounded up, from 1 to 8.
            Assert.Equal(Math.Min(8, Math.Max(1, CInt(Math.Ceiling(genommen / 14.0)))), M.kbl)
        End Using
    End Sub

    <Fact>
    Public Sub RegistrationNumberIsTheVolumeSerialDividedByKbl()
        ' The serial of the file system holding "/": the first word of the fsid that stat prints.
        Dim p = Process.Start(New ProcessStartInfo("stat", "-f -c %i /") With {.UseShellExecute = False, .RedirectStandardOutput = True})
        Dim fsid = Convert.ToUInt64(p.StandardOutput.ReadToEnd().Trim(), 16)
        p.WaitForExit()
        Dim serial = BitConverter.ToInt32(BitConverter.GetBytes(fsid >> 32), 0)

        Using f = StartDialog()
            ' Integer /= Integer rounds the quotient back to Integer.
            Dim nummer = CInt(serial / M.kbl)
            Assert.Equal(nummer.ToString(), f.lblSerialNumber.Text)
            Assert.Equal(CStr(Math.Abs(CDbl(nummer))), M.registration_code)
        End Using
    End Sub

    <Fact>
    Public Sub AcceptedCodeOpensTheMainWindowByTimer()
        Using f = StartDialog()
            Assert.Equal("Activation-Code is OK", f.Label4.Text)
            Assert.Equal("START", f.Button1.Text)
            Dim bis = Date.Now.AddSeconds(5)
            Do While f.Visible And Date.Now < bis
                Application.DoEvents()
                Threading.Thread.Sleep(20)
            Loop
            Assert.False(f.Visible)
            Assert.True(F1.Visible)
            F1.Hide()
        End Using
    End Sub
End Class
