''' <summary>
''' Shows a user's rights as five check boxes: SetOpcRechte tests bits 1, 2, 4, 8 and 16 of a key,
''' each bit setting one box, and a key of -1 clears every box.
''' </summary>
Public Class ucOpcUserInfo

    Public Sub SetOpcRechte(ByVal UserKey As SByte)

        ' As an SByte, -1 has every bit set, so without this branch the bit tests below would tick
        ' all five boxes.
        If UserKey = -1 Then
            cbProzess.Checked = False
            cbSystem.Checked = False
            cbStatistik.Checked = False
            cbVerwaltung.Checked = False
            cbSystemtest.Checked = False
        Else
            ' For example, a key of 5 ticks cbProzess and cbStatistik and clears the other three;
            ' bits above 16 are ignored.
            If UserKey And 1 Then
                cbProzess.Checked = True
            Else
                cbProzess.Checked = False
            End If
            If UserKey And 2 Then
                cbSystem.Checked = True
            Else
                cbSystem.Checked = False
            End If
            If UserKey And 4 Then
                cbStatistik.Checked = True
            Else
                cbStatistik.Checked = False
            End If
            If UserKey And 8 Then
                cbVerwaltung.Checked = True
            Else
                cbVerwaltung.Checked = False
            End If
            If UserKey And 16 Then
                cbSystemtest.Checked = True
            Else
                cbSystemtest.Checked = False
            End If
        End If

    End Sub
End Class
