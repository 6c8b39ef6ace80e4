' Builds a semicolon-separated sales report for one cash register session and uploads it by FTP.
' Export loads the session, checks that its store has an entry in Def.ILNRef, and takes the
' store's ILN, FTP user name and password from that entry. It writes a header line, a group line
' and one position line per ticket line, saves the report locally as ASCII, then hands it to
' Transfer. Transfer replaces any copy already in the remote inbox folder. dcCaisseDataContext is
' the LINQ to SQL context that exposes the four tables the query reads.
Imports System.Text
Imports System.Data.Linq
Imports System.Data.Linq.Mapping
Imports System.Data.Linq.SqlClient
Imports System.Data.Common.DbConnection
Imports System.Windows.Forms
Imports EnterpriseDT.Net.Ftp
Imports Syvoza
Imports Syvoza.slConnect.defs

Class cCaisseExport

    ''' <summary>
    ''' Nothing is returned; every outcome, including an unknown session id or an unconfigured
    ''' store, is reported to the user by a message box.
    ''' </summary>
    Public Shared Sub Export(ByVal idCaisse As Integer)

        Dim s As New System.Text.StringBuilder
        Using dc As New dcCaisseDataContext(gDBConfigMgr.cxString)
            Dim cReq = (From c In dc.Caisse Where c.id = idCaisse).FirstOrDefault
            If cReq Is Nothing Then
                slTools.SyvozaMessage.Show("Code de caisse invalide !", "Erreur EDI")
                Exit Sub
            End If

            If Not Def.ILNRef.ContainsKey(cReq.idMag) Then
                slTools.SyvozaMessage.Show("Ce magasin n'est pas configuré pour les transferts ZENVORIO", "Module EDI")
                Exit Sub
            End If

            ' The header holds the user name and store id, the generation time, the session id and
            ' the store ILN. It gives the session date twice, as period start and end.
            s.AppendLine(String.Format("SRPHDR;;S101001 {0} {1};{2:yyyyMMdd};1;{3};8713393000015;{4};EUR;{5:yyyyMMdd};{6:yyyyMMdd}", Def.ILNRef(cReq.idMag).username, cReq.idMag, Now, cReq.id, Def.ILNRef(cReq.idMag).ILN, cReq.date, cReq.date))
            s.AppendLine(String.Format("SRPGRP;{0};{1:yyyyMMdd};;;;;;;;", Def.ILNRef(cReq.idMag).ILN, cReq.date))

            ' The query is deferred and runs when the loop enumerates it; the inner joins drop
            ' lines whose ticket or article is missing.
            Dim lReq = From l In dc.TicketLignes
                       Join t In dc.Tickets On l.idTicket Equals t.id
                       Join a In dc.Articles On l.idArticle Equals a.id
                       Where t.idCaisse = idCaisse
                       Select l.quantite, l.pVente, l.remise, l.TVA, a.codeB_EAN

            ' Position numbers start at 1 and follow the order the database returns rows in, since
            ' the query has no ordering.
            Dim cpt As Integer = 1

            For Each l In lReq

                ' A null discount counts as zero.
                Dim remise As Double = l.remise.GetValueOrDefault()

                ' Prices are written in cents and rounded by the #0 format, net of VAT and then
                ' gross. The last two values add the discount back. For example, with pVente 12,
                ' TVA 20 and remise 3, the fields are 1000, 1200, 1250 and 1500.
                s.AppendLine(String.Format("SRPPOS;{0};{1};{2};;{3:#0};{4:#0};{5:#0};{6:#0};;", cpt, l.codeB_EAN, slTools.cTools.SignPos(l.pVente) * l.quantite, Math.Abs(l.pVente / (1 + (l.TVA / 100)) * 100), _
                                                                      Math.Abs(l.pVente * 100), _
                                                                      Math.Abs(((l.pVente + remise) / (1 + (l.TVA / 100))) * 100), _
                                                                      Math.Abs((l.pVente + remise) * 100)))
                cpt = cpt + 1
            Next

            ' The name is relative, so the file lands in the working directory, and a rerun for
            ' the same store and date overwrites it.
            Dim fichier As String = String.Format("SLSRPT_{0}_{1:yyyyMMdd}.csv", cReq.idMag, cReq.date)
            My.Computer.FileSystem.WriteAllText(fichier, s.ToString(), False, System.Text.Encoding.ASCII)

            Transfer(fichier, Def.ILNRef(cReq.idMag).username, Def.ILNRef(cReq.idMag).pass)
        End Using
    End Sub


    Private Shared Sub Transfer(ByVal fileName As String, ByVal userName As String, ByVal password As String)

        Using ftpClient As New FTPConnection

            ftpClient.ServerAddress = My.Settings.FtpServer
            ftpClient.ServerPort = 21
            ftpClient.UserName = userName
            ftpClient.Password = password
            ' Any failure from Connect through UploadFile is caught below and shown with the
            ' exception text.
            ftpClient.Timeout = 10000

            Dim remotefilename As String = "inbox/" & fileName

            Try
                ftpClient.Connect()
                If ftpClient.Exists(remotefilename) Then
                    ftpClient.DeleteFile(remotefilename)
                End If
                ftpClient.UploadFile(fileName, remotefilename)
                slTools.SyvozaMessage.Show("Le transfert de la caisse a été effectué.", "Transfert EDI", slTools.SyvozaMessageBoxButtons.OK, MessageBoxIcon.Information)
            Catch ex As Exception
                slTools.SyvozaMessage.Show("Le transfert de la caisse a échoué.", ex.ToString, "Transfert EDI")
            Finally
                ' The connection is checked first because Connect itself may have failed.
                If ftpClient.IsConnected Then
                    ftpClient.Close()
                End If
            End Try
        End Using
    End Sub
End Class

<Database(Name:="Detail")> _
Public Class dcCaisseDataContext
    Inherits System.Data.Linq.DataContext

    ''' <summary>
    ''' The mapping source is shared so the attribute mapping is built once for all context
    ''' instances.
    ''' </summary>
    Private Shared mappingSource As System.Data.Linq.Mapping.MappingSource = New System.Data.Linq.Mapping.AttributeMappingSource()

    Public Sub New()
        MyBase.New(My.MySettings.Default.DetailConnectionString1, mappingSource)
    End Sub

    Public Sub New(ByVal connection As String)
        MyBase.New(connection, mappingSource)
    End Sub

    Public Sub New(ByVal connection As System.Data.IDbConnection)
        MyBase.New(connection, mappingSource)
    End Sub

    Public Sub New(ByVal connection As String, ByVal mappingSource As System.Data.Linq.Mapping.MappingSource)
        MyBase.New(connection, mappingSource)
    End Sub

    Public Sub New(ByVal connection As System.Data.IDbConnection, ByVal mappingSource As System.Data.Linq.Mapping.MappingSource)
        MyBase.New(connection, mappingSource)
    End Sub

    Public ReadOnly Property Tickets() As System.Data.Linq.Table(Of Ticket)
        Get
            Return Me.GetTable(Of Ticket)()
        End Get
    End Property

    Public ReadOnly Property TicketLignes() As System.Data.Linq.Table(Of TicketLigne)
        Get
            Return Me.GetTable(Of TicketLigne)()
        End Get
    End Property

    Public ReadOnly Property Articles() As System.Data.Linq.Table(Of Article)
        Get
            Return Me.GetTable(Of Article)()
        End Get
    End Property

    Public ReadOnly Property Caisse() As System.Data.Linq.Table(Of Caisse)
        Get
            Return Me.GetTable(Of Caisse)()
        End Get
    End Property
End Class
