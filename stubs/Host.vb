' Stand-in for the Syvoza retail host: its start, which loads the module named on the command
' line and shows its menu entries as buttons, and the host types that extEDI calls.
Imports System.Configuration
Imports System.Drawing
Imports System.Windows.Forms

Namespace Syvoza
    Module Program
        Sub Main(ByVal args As String())
            Dim t As Type = Reflection.Assembly.LoadFrom(args(0)).GetType("extEDI.frmDetail", True)
            t.GetMethod("InitModule").Invoke(Nothing, Nothing)
            Dim menu As Object() = {New ArrayList}
            t.GetMethod("AddMenuItems").Invoke(Nothing, menu)

            Dim host As New Form With {.Text = "Syvoza", .Width = 480, .Height = 140}
            Dim ribbon As New FlowLayoutPanel With {.Dock = DockStyle.Fill}
            Dim tip As New ToolTip
            For Each m As slBase.extDefs.cMenuDest In menu(0)
                Dim b As New Button With {.Text = m.name, .Image = m.image, .TextImageRelation = TextImageRelation.ImageAboveText, .AutoSize = True}
                tip.SetToolTip(b, m.tooltip)
                Dim command As String = m.command
                AddHandler b.Click, Sub()
                                        If command = "UpdateExtModule" Then
                                            slTools.SyvozaMessage.Show("La mise à jour des modules est une commande de Syvoza, pas du module.", "Syvoza")
                                        Else
                                            t.GetMethod(command).Invoke(Nothing, Nothing)
                                        End If
                                    End Sub
                ribbon.Controls.Add(b)
            Next
            host.Controls.Add(ribbon)
            Application.Run(host)
        End Sub
    End Module
End Namespace

Namespace Syvoza.slTools
    Public Enum SyvozaMessageBoxButtons
        OK = MessageBoxButtons.OK
    End Enum

    ''' <summary>Silent: set by a test, so that no box waits for a click. LastText: the text last shown.</summary>
    Public Class SyvozaMessage
        ''' <summary>
        ''' With Silent set, each Show overload only records LastText and returns at once, unlike
        ''' MessageBox.Show, which blocks until the box is closed.
        ''' </summary>
        Public Shared Silent As Boolean
        Public Shared LastText As String

        Public Shared Sub Show(ByVal text As String, ByVal caption As String)
            Show(text, caption, SyvozaMessageBoxButtons.OK, MessageBoxIcon.None)
        End Sub

        Public Shared Sub Show(ByVal text As String, ByVal details As String, ByVal caption As String)
            LastText = text
            If Not Silent Then MessageBox.Show(text & vbCrLf & details, caption, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Sub

        Public Shared Sub Show(ByVal text As String, ByVal caption As String, ByVal buttons As SyvozaMessageBoxButtons, ByVal icon As MessageBoxIcon)
            LastText = text
            If Not Silent Then MessageBox.Show(text, caption, CType(buttons, MessageBoxButtons), icon)
        End Sub
    End Class

    Public Class cTools
        Public Shared Function SignPos(ByVal value As Double) As Integer
            Return If(value < 0, -1, 1)
        End Function
    End Class
End Namespace

Namespace Syvoza.slConnect.defs
    Public Module gDBConfigMgr
        Public ReadOnly cxString As String = ConfigurationManager.ConnectionStrings("Detail").ConnectionString
    End Module
End Namespace

Namespace Syvoza.slBase.extDefs
    Public Class cMenuDest
        Public tab, group, name, command As String, image As Image, tooltip As String

        Public Sub New(ByVal tab As String, ByVal group As String, ByVal name As String, ByVal command As String, ByVal image As Image, ByVal tooltip As String)
            Me.tab = tab : Me.group = group : Me.name = name : Me.command = command : Me.image = image : Me.tooltip = tooltip
        End Sub
    End Class
End Namespace
