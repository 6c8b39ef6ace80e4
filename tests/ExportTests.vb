Imports System.Data.Common
Imports System.IO
Imports System.Windows.Forms
Imports extEDI
Imports Syvoza.slTools
Imports Xunit

''' <summary>
''' What the host gives the module: InitModule called, a Detail database made from Detail.sql, and
''' pyftpdlib on 127.0.0.1:21 serving the login of store 34 only.
''' </summary>
Public Class Host
    Implements IDisposable

    ''' <summary>
    ''' The pyftpdlib process started by the constructor; Dispose kills it.
    ''' </summary>
    Private ReadOnly ftp As Process

    ''' <summary>
    ''' xUnit builds one Host before the first test of ExportTests and shares it with all of them,
    ''' so the database, settings and FTP server are set up once per run of the class.
    ''' </summary>
    Public Sub New()
        frmDetail.InitModule()
        ' With Silent set, no message box waits for a click, and each message lands only in
        ' LastText, which the tests read.
        SyvozaMessage.Silent = True
        ' This points the module's uploads at the local server started below.
        extEDI.My.MySettings.Default("FtpServer") = "127.0.0.1"
        ' Each run starts from a fresh file; File.Delete does nothing when the file is absent.
        File.Delete("Detail.sdf")
        Using cx As DbConnection = DbProviderFactories.GetFactory("Mono.Data.Sqlite").CreateConnection()
            cx.ConnectionString = "Data Source=Detail.sdf"
            cx.Open()
            Dim cmd As DbCommand = cx.CreateCommand()
            ' Detail.sql is sent as a single command, so it can hold several statements that
            ' create the tables.
            cmd.CommandText = File.ReadAllText("Detail.sql")
            cmd.ExecuteNonQuery()
            ' Register 1 of store 34: a line at 12 (VAT 20, discount 3), one at a negative price with
            ' no discount, one whose article is missing. Register 2: store 50, not in Def.ILNRef.
            ' Register 3: store 29, whose login the server refuses.
            For Each row As Object() In {({"Caisse", 1, 34, "2026-12-01"}), ({"Caisse", 2, 50, "2026-12-02"}), ({"Caisse", 3, 29, "2026-12-03"}),
                                        ({"Ticket", 1, 1}), ({"Ticket", 2, 1}), ({"Ticket", 3, 2}), ({"Ticket", 4, 3}),
                                        ({"Article", 1, "4006381333931"}), ({"Article", 2, "5012345678900"}),
                                        ({"TicketLigne", 1, 1, 1, 1, 12, 3, 20}), ({"TicketLigne", 2, 1, 2, 2, -5.5, DBNull.Value, 5.5}),
                                        ({"TicketLigne", 3, 2, 99, 1, 7, DBNull.Value, 20}), ({"TicketLigne", 4, 3, 1, 1, 1, DBNull.Value, 20}),
                                        ({"TicketLigne", 5, 4, 1, 1, 1, DBNull.Value, 20})}
                cmd = cx.CreateCommand()
                ' There is one placeholder per value after the table name, filled in column order:
                ' the Caisse row of four items gives INSERT INTO Caisse VALUES (?, ?, ?).
                cmd.CommandText = "INSERT INTO " & row(0) & " VALUES (?" & String.Concat(Enumerable.Repeat(", ?", row.Length - 2)) & ")"
                For Each value As Object In row.Skip(1)
                    Dim p As DbParameter = cmd.CreateParameter()
                    p.Value = value
                    cmd.Parameters.Add(p)
                Next
                cmd.ExecuteNonQuery()
            Next
        End Using
        ' The server's root is ftp and the export writes into its inbox, so the tests read
        ' uploaded files straight from ftp/inbox.
        Directory.CreateDirectory("ftp/inbox")
        ' The -w flag gives the single login write access, which uploading and deleting need.
        ftp = Process.Start("/usr/bin/python3", "-m pyftpdlib -i 127.0.0.1 -p 21 -u EDI_USER_1 -P PASSWORD_PLACEHOLDER_1 -d ftp -w")
        ' This waits up to about ten seconds, 100 tries 100 ms apart, until the port accepts a
        ' connection; if it never does, the loop just ends and the FTP tests fail later.
        For i As Integer = 1 To 100
            Try
                Using New Net.Sockets.TcpClient("127.0.0.1", 21)
                End Using
                Exit For
            Catch ex As Net.Sockets.SocketException
                Threading.Thread.Sleep(100)
            End Try
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ftp.Kill()
    End Sub
End Class

Public Class ExportTests
    Implements IClassFixture(Of Host)

    ''' <summary>
    ''' This is the expected file for register 1 on 2026-12-01. The header carries today's date,
    ''' taken when the test class instance is made, so it must match the day the export runs.
    ''' </summary>
    Private ReadOnly report As String() = {"SRPHDR;;S101001 EDI_USER_1 34;" & Now.ToString("yyyyMMdd") & ";1;1;8713393000015;8717619620438;EUR;20261201;20261201",
                                           "SRPGRP;8717619620438;20261201;;;;;;;;",
                                           "SRPPOS;1;4006381333931;1;;1000;1200;1250;1500;;",
                                           "SRPPOS;2;5012345678900;-2;;521;550;521;550;;"}

    ''' <summary>Searches one day in frmCaisseStat2 and clicks Export ZENVORIO on the first row.</summary>
    Private Shared Sub ExportDay(ByVal day As Date)
        ' LastText is cleared first so a test can tell that no message was shown at all.
        SyvozaMessage.LastText = Nothing
        Using dlg As New frmCaisseStat2
            ' The form is shown so its buttons can be selected; PerformClick raises Click only on
            ' a control that can be selected.
            dlg.Show()
            ' The same day at both ends makes a one-day search, and the first row of that search
            ' is the register exported.
            dlg.elemSel.dtFrom.Value = day
            dlg.elemSel.dtTo.Value = day
            dlg.btSearch.PerformClick()
            dlg.btExportZenvorio.PerformClick()
        End Using
    End Sub

    <Fact>
    Public Sub InitModule_puts_each_store_under_its_id()
        ' Assert.Equal compares the keys in sequence, so InitModule must add the stores in this
        ' order.
        Assert.Equal({34, 29, 33, 47}, Def.ILNRef.Keys)
        Assert.All(Def.ILNRef, Sub(s) Assert.Equal(s.Key, s.Value.idMag))
    End Sub

    <Fact>
    Public Sub AddMenuItems_gives_the_two_buttons_with_their_images()
        Dim buttons As New ArrayList
        frmDetail.AddMenuItems(buttons)
        Dim menu = buttons.Cast(Of Syvoza.slBase.extDefs.cMenuDest)()
        ' There must be exactly two entries: the search first, then UpdateExtModule.
        Assert.Equal({"CaisseRech", "UpdateExtModule"}, menu.Select(Function(m) m.command))
        Assert.All(menu, Sub(m) Assert.Equal(32, m.image.Width))
    End Sub

    <Fact>
    Public Sub CaisseRech_shows_the_search_with_Export_ZENVORIO()
        Dim shown As frmCaisseStat2 = Nothing
        Dim parent As Control = Nothing
        ' The test relies on CaisseRech running a message loop until its form closes, as a modal
        ' dialog does. The tick, raised inside that loop after 200 ms, reads the open form and
        ' closes it.
        Dim timer As New Timer With {.Interval = 200, .Enabled = True}
        AddHandler timer.Tick, Sub()
                                   ' The timer is stopped first so the handler runs only once.
                                   timer.Stop()
                                   ' Single fails unless exactly one frmCaisseStat2 is open.
                                   shown = Application.OpenForms.OfType(Of frmCaisseStat2).Single()
                                   parent = shown.btExportZenvorio.Parent
                                   shown.btClose.PerformClick()
                               End Sub
        frmDetail.CaisseRech()
        ' The export button must sit inside the dialog's sizer.
        Assert.Same(shown.szDialog, parent)
        ' Close only hides a form shown modally, so this holds only if CaisseRech disposes the
        ' form after it closes.
        Assert.True(shown.IsDisposed)
    End Sub

    <Fact>
    Public Sub Export_ZENVORIO_writes_the_report_and_uploads_it()
        ' Register 1 of store 34 on that day gives SLSRPT_34_20261201.csv: the store id, then the
        ' register date.
        ExportDay(#12/1/2026#)
        Assert.Equal("Le transfert de la caisse a été effectué.", SyvozaMessage.LastText)
        ' The report is also kept in the working directory, not only uploaded.
        Assert.Equal(report, File.ReadAllLines("SLSRPT_34_20261201.csv"))
        Assert.Equal(report, File.ReadAllLines("ftp/inbox/SLSRPT_34_20261201.csv"))
    End Sub

    <Fact>
    Public Sub A_second_export_replaces_the_remote_file()
        ' The test writes the stale content itself, so the check holds whichever test runs first.
        File.WriteAllText("ftp/inbox/SLSRPT_34_20261201.csv", "old")
        ExportDay(#12/1/2026#)
        Assert.Equal(report, File.ReadAllLines("ftp/inbox/SLSRPT_34_20261201.csv"))
    End Sub

    <Fact>
    Public Sub Export_ZENVORIO_does_nothing_on_a_grid_with_its_header_row_only()
        ' No register is dated 30 November, so the grid keeps only its header row and no message
        ' is expected.
        ExportDay(#11/30/2026#)
        Assert.Null(SyvozaMessage.LastText)
    End Sub

    <Theory>
    <InlineData(99, 0, "Code de caisse invalide !", False)>
    <InlineData(2, 50, "Ce magasin n'est pas configuré pour les transferts ZENVORIO", False)>
    <InlineData(3, 29, "Le transfert de la caisse a échoué.", True)>
    Public Sub Export_stops_with_a_message(ByVal idCaisse As Integer, ByVal idMag As Integer, ByVal message As String, ByVal written As Boolean)
        ' The export is called directly with a register id, without the dialog.
        cCaisseExport.Export(idCaisse)
        Assert.Equal(message, SyvozaMessage.LastText)
        ' Registers 1 to 3 are dated 1 to 3 December, so the id doubles as the day: (3, 29) looks
        ' for SLSRPT_29_20261203.csv, and for 99 the name can never exist. Only the refused login
        ' leaves a local file.
        Assert.Equal(written, File.Exists(String.Format("SLSRPT_{0}_202612{1:00}.csv", idMag, idCaisse)))
        ' No case may leave a file on the server for its store.
        Assert.Empty(Directory.GetFiles("ftp/inbox", "SLSRPT_" & idMag & "_*"))
    End Sub
End Class
