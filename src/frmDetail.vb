''' <summary>
''' Supplies this module's shared entry points: InitModule fills Def.ILNRef with per-store EDI
''' entries keyed by store id, AddMenuItems appends two menu descriptors, and CaisseRech opens the
''' search form modally.
''' </summary>
Public Class frmDetail

    Public Shared Sub InitModule()
        ' Each key repeats its entry's idMag, so a lookup by store id returns that store's ILN,
        ' username and pass.
        Def.ILNRef.Add(34, New Def.magInfo With {.idMag = 34, .ILN = "8717619620438", .username = "EDI_USER_1", .pass = "PASSWORD_PLACEHOLDER_1"})
        Def.ILNRef.Add(29, New Def.magInfo With {.idMag = 29, .ILN = "8717619620445", .username = "EDI_USER_2", .pass = "PASSWORD_PLACEHOLDER_2"})
        Def.ILNRef.Add(33, New Def.magInfo With {.idMag = 33, .ILN = "8717619620452", .username = "EDI_USER_3", .pass = "PASSWORD_PLACEHOLDER_3"})
        Def.ILNRef.Add(47, New Def.magInfo With {.idMag = 47, .ILN = "8717619620490", .username = "EDI_USER_4", .pass = "PASSWORD_PLACEHOLDER_4"})
    End Sub

    ''' <summary>
    ''' Appends two descriptors to the caller's list without checking for duplicates, so repeated
    ''' calls add them again.
    ''' </summary>
    Public Shared Sub AddMenuItems(ByRef buttons As ArrayList)
        buttons.Add(New Syvoza.slBase.extDefs.cMenuDest("rbTabCaisses", "rbGrpCaisseConsult", "cmd_CaisseRech", "CaisseRech", My.Resources.Caisse_Rech_32, "Recherche de caisses sur une période."))
        buttons.Add(New Syvoza.slBase.extDefs.cMenuDest("rbTabCaisses", "EDI", "Mise à jour", "UpdateExtModule", My.Resources.update_32, "Mise à jour du module"))
    End Sub

    Public Shared Sub CaisseRech()

        ' The Using block disposes the form once ShowDialog returns.
        Using dlg As New frmCaisseStat2
            dlg.ShowDialog()
        End Using

    End Sub

End Class
