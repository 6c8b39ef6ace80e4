Imports System.Data.Linq.Mapping

' The tables of the Detail database that cCaisseExport reads (src/Detail.sql), with the columns it uses.

<Table()> _
Public Class Caisse
    ''' <summary>
    ''' Primary key of the register; Ticket.idCaisse refers to it, and idMag is the store id that
    ''' keys Def.ILNRef.
    ''' </summary>
    <Column(IsPrimaryKey:=True)> Public id As Integer
    <Column()> Public idMag As Integer
    ''' <summary>
    ''' Brackets are needed because Date is a Visual Basic keyword; the column itself is named date.
    ''' </summary>
    <Column()> Public [date] As Date
End Class

<Table()> _
Public Class Ticket
    <Column(IsPrimaryKey:=True)> Public id As Integer
    <Column()> Public idCaisse As Integer
End Class

<Table()> _
Public Class TicketLigne
    <Column()> Public idTicket As Integer
    <Column()> Public idArticle As Integer
    <Column()> Public quantite As Integer
    <Column()> Public pVente As Double
    ''' <summary>
    ''' A NULL in this column is read as Nothing, which is why this field alone is nullable.
    ''' </summary>
    <Column()> Public remise As Double?
    <Column()> Public TVA As Double
End Class

<Table()> _
Public Class Article
    <Column(IsPrimaryKey:=True)> Public id As Integer
    <Column()> Public codeB_EAN As String
End Class
