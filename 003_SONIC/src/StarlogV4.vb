Module StarlogV4
    ''' <summary>
    ''' Returns a status message. "SONIC" means the test passed, and an empty string comes back for
    ''' unknown commands or when nothing is reported.
    ''' </summary>
    Public Function StarlogV4_command() As String

        '-------------------------------------------------------
        '   StarlogV4 command line interface
        '   inputs:   Command line options
        '   output:   textString: status message
        '-------------------------------------------------------

        Dim file_PATH As String
        Dim CFN As Integer
        Dim NID As Double
        Dim LNID As Integer
        Dim txtList As String()
        Dim txtString As String

        MF.Visible = True                       'disable general user interface
        MF.MenuStrip.Visible = False
        MF.StarlogV4Mode = True
        MF.AdvanceMode = False
        MF.FactoryMode = False

        If find_QSD() = False Then              'test if QSD is present
            Return MF.ComState.Text             'return failure message
        End If

        ' Bit 3 of dev_OPT must be set before any command runs.
        If (MF.dev_OPT And &H8) = 0 Then        'test if logging enabled
            Return "Logger function not available"
        End If

        MF.SFR_logCB.Checked = True             'enable logging
        Call MF.test_MODE()

        '--------------  read and parse commands from input line  -------------

        txtList = Split(Command(), ";")        'split Command() string into command list
        ' Only the first four characters are compared, case-insensitively, so "program" matches
        ' "PROG".
        txtString = UCase(Microsoft.VisualBasic.Left(txtList(0), 4))

        If txtString = "PROG" Then
            If (MF.dev_FLG And &H7) <> &H7 Then
                ' The integers concatenate as decimal, sending "10 65535 7".
                If Settings.update_CDT("10 " & &HFFFF & " " & &H7) = False Then
                    Return ("Could not enable logger functionality")
                End If                          'set CDT logging all-all
            End If

            ' file_SCHEME runs whenever a file is named, whatever the field count after it; a bare
            ' PROG returns the status. The .sfd file name is the serial in five digits, e.g. 42
            ' gives "00042.sfd".
            If txtList.Length > 1 AndAlso file_SCHEME(txtList(1)) And (txtList.Length = 3) Then ' file scheme check
                If My.Computer.FileSystem.FileExists(txtList(2) + "\" + Format$(MF.dev_SNUM, "00000") + ".sfd") Then
                    My.Computer.FileSystem.DeleteFile(txtList(2) + "\" + Format$(MF.dev_SNUM, "00000") + ".sfd")
                End If
            End If
            Return MF.LBBot.Text
        End If

        If txtString = "UNLO" Then
            ' Fields are folder, CSV prefix and mode; only an exact "FULL" removes the old .sfd
            ' first.
            If txtList(3) = "FULL" Then
                If My.Computer.FileSystem.FileExists(txtList(1) + "\" + Format$(MF.dev_SNUM, "00000") + ".sfd") Then
                    My.Computer.FileSystem.DeleteFile(txtList(1) + "\" + Format$(MF.dev_SNUM, "00000") + ".sfd")
                End If
            End If

            CFN = file_UNLOAD(txtList(1))
            If CFN Then
                LNID = 0
                For Each RDF As String In My.Computer.FileSystem.GetFiles(txtList(1), FileIO.SearchOption.SearchTopLevelOnly, txtList(2) + "_*.csv") ' search for files on directory level 0 = TOPDIRECTRORY ONLY
                    ' Reads three characters after the last underscore, e.g. "site_007.csv" gives
                    ' 7.
                    NID = Val(Mid(RDF, InStrRev(RDF, "_") + 1, 3))
                    If LNID < NID Then
                        LNID = NID  'assume that most recent NID is highest?
                    End If
                Next

                file_PATH = txtList(1) + "\" + Format$(MF.dev_SNUM, "00000") + ".SFD"

                ' The next number is the highest found plus one, e.g. 7 gives "_08", and with no
                ' files it gives "_01".
                file_DISPLAY(".CSV", file_PATH, txtList(1) + "\" + txtList(2) + "_" & Format$(LNID + 1, "#00") + ".csv", CFN)

            End If

            Return MF.LBBot.Text
        End If

        If txtString = "TEST" Then
            Call DisplayStatus()
            Return "SONIC"                      'return success
        End If

        If txtString = "HIST" Then
            ' HIST and CONF end at the final empty return after their dialog closes.
            Call Spectrum.ShowDialog()
        End If

        If txtString = "INIT" Then
            If file_INILG() And (txtList.Length = 2) Then
                If My.Computer.FileSystem.FileExists(txtList(1) + "\" + Format$(MF.dev_SNUM, "00000") + ".sfd") Then
                    My.Computer.FileSystem.DeleteFile(txtList(1) + "\" + Format$(MF.dev_SNUM, "00000") + ".sfd")
                End If
            End If
            Return MF.LBBot.Text
        End If

        If txtString = "CONF" Then
            If txtList.Length = 2 Then
                MF.AdvanceMode = True
            End If
            Call Settings.ShowDialog()
        End If

        If txtString = "FIRM" Then

            'indirectly checks if firmware rev file is present on server, if not, returns failure
            file_PROM("QSD_REV" & MF.dev_REV & "*", txtList(1))

            ' Only a status containing "Comp" counts as success, otherwise "" is returned.
            If InStr(MF.LBBot.Text, "Comp") Then
                Return MF.LBBot.Text
            End If

        End If
    
        Return ""                             'return (no) message

    End Function

End Module
