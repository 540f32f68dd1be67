''' <summary>
''' Derives day counts from stored dates and writes them to shared variables. kblq turns a day count
''' into a bucket. pixel_berechnen keeps its dates in a local file, and pixel_skalieren keeps them
''' in the registry. Both read an earliest date and a last-seen date, then write back the earliest
''' date with today as the last-seen date. They report the days since the earliest date. mpc_el
''' counts the days from a fixed start date to today.
''' </summary>
Module sichern_

    Sub kblq()
        Dim kfloat As Single
        kfloat = CSng(itage_wird_genommen / kbl2)
        ' The default of 8 covers ratios above 7, which no branch below matches.
        kbl = 8
        mu4 = 1

        ' The branches take the ceiling of the ratio. For example, 10 with kbl2 = 3 gives 3.33, so
        ' kbl = 4. A ratio of zero or below gives 1.
        If kfloat <= 1 Then
            kbl = 1
        End If
        If kfloat > 1 And kfloat <= 2 Then
            kbl = 2
        End If
        If kfloat > 2 And kfloat <= 3 Then
            kbl = 3
        End If
        If kfloat > 3 And kfloat <= 4 Then
            kbl = 4
        End If
        If kfloat > 4 And kfloat <= 5 Then
            kbl = 5
        End If
        If kfloat > 5 And kfloat <= 6 Then
            kbl = 6
        End If
        If kfloat > 6 And kfloat <= 7 Then
            kbl = 7
        End If
        kbl3 = itage_wird_genommen

    End Sub

    Sub pixel_berechnen(ByVal itage)

        Dim datei As String
        datei = System.Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData)
        ' mdate is appended with no separator, so it must supply its own path separator.
        datei += mdate

        Dim reg_date_heute As String
        Dim reg_date_alt As String
        Dim reg_date_gespeichert As String
        Dim i As Integer
        reg_date_heute = CStr(Date.Today)
        ' On the first run the file is written as 80 padding lines followed by today's date twice.
        ' The reader below then finds the earliest and last-seen dates right after the padding.
        If (Dir(datei) = "") Then
            reg_date_alt = reg_date_heute
            reg_date_gespeichert = reg_date_heute
            Dim fi As New System.IO.FileInfo(datei)
            Dim sw As New System.IO.StreamWriter(datei)
            For i = 1 To 80
                sw.WriteLine("                   ")
            Next
            sw.WriteLine(reg_date_alt)
            sw.WriteLine(reg_date_gespeichert)
            sw.Close()
        End If
        Dim fii As New System.IO.FileInfo(datei)
        Dim srr As New System.IO.StreamReader(datei)
        For i = 1 To 80
            reg_date_alt = srr.ReadLine()
        Next

        reg_date_alt = srr.ReadLine()
        reg_date_gespeichert = srr.ReadLine()
        srr.Close()


        ' A negative result means the stored last-seen date is later than today. In that case the
        ' result becomes 1000 and the file is not rewritten.
        mdatediff_datei = DateDiff("d", reg_date_gespeichert, reg_date_heute)

        If mdatediff_datei < 0 Then
            mdatediff_datei = 1000

        Else
            Dim fiii As New System.IO.FileInfo(datei)
            Dim swr As New System.IO.StreamWriter(datei)
            For i = 1 To 80
                swr.WriteLine("                   ")
            Next
            swr.WriteLine(reg_date_alt)
            swr.WriteLine(reg_date_heute)
            swr.Close()
            ' A result of 0 is raised to 1, so the first day counts as day 1. An earliest date two
            ' days back gives 2.
            mdatediff_datei = DateDiff("d", reg_date_alt, reg_date_heute)
            If mdatediff_datei = 0 Then
                mdatediff_datei = 1
            End If
        End If
    End Sub



    Sub pixel_skalieren(ByVal itage)

        Dim reg_date_heute As String
        Dim reg_date_gespeichert As String
        Dim reg_date_alt As String
        reg_date_heute = CStr(Date.Today)
        reg_date_alt = CStr(My.Computer.Registry.GetValue(mk1, mk2, Nothing))
        reg_date_gespeichert = CStr(My.Computer.Registry.GetValue(mk1, mk3, Nothing))
        ' A missing registry value converts to an empty string, and today's date is used in its
        ' place.
        If reg_date_alt = "" Then
            reg_date_alt = reg_date_heute
        End If
        If reg_date_gespeichert = "" Then
            reg_date_gespeichert = reg_date_heute
        End If

        mdatediff_reg = DateDiff("d", reg_date_gespeichert, reg_date_heute)

        ' This applies the same rule as the file version: a last-seen date later than today gives
        ' 1000 and skips the write.
        If mdatediff_reg < 0 Then
            mdatediff_reg = 1000

        Else
            My.Computer.Registry.SetValue(mk1, mk2, reg_date_alt)
            My.Computer.Registry.SetValue(mk1, mk3, reg_date_heute)
            mdatediff_reg = DateDiff("d", reg_date_alt, reg_date_heute)
            If mdatediff_reg = 0 Then
                mdatediff_reg = 1
            End If
        End If
    End Sub

    Sub mpc_el()
        Dim start As String
        Dim molddat As String
        Dim mmdat As String
        start = "20.08.2023"
        molddat = start
        mmdat = CStr(Date.Today)
        ' Both dates are strings that DateDiff parses with the current culture's date format.
        mku_testversion = DateDiff("d", molddat, mmdat)
    End Sub


End Module
