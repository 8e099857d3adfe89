' Applies a cylinder choice from the combo box over the cylinder grid to the cell at mCol/mRow,
' fills in the part number, date and flag columns, and parses the name into per-gas entries kept
' in m_EditCylinderGas for the current row. InletUpdate then refreshes that row's entry in the
' four inlet-gas combos and resets unused gas slots. ClearCylinderName empties a row instead. mCol
' and mRow must already mark the cell being edited.
Imports Microsoft.VisualBasic
Imports System
Imports DockingE2.mdlCalibrationStation
Imports DockingE2.SDMBASE
Imports DockingE2.SDM6000

Partial Public Class frmSDMConfig
    Inherits System.Windows.Forms.Form

    Private Sub cmbCylinder_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbCylinder.SelectedIndexChanged
        Dim iGasCount As Integer = 0
        Dim tmpRow As Integer
        Dim tmpText As String
        tmpRow = dgvCylinder.CurrentRow.Index
        tmpText = cmbCylinder.Text
        ' A DBNull cell counts as empty text, so nothing is changed or flagged modified unless the
        ' chosen text differs.
        If IIf(dgvCylinder(mCol, mRow).Value Is DBNull.Value, "", dgvCylinder(mCol, mRow).Value) <> tmpText Then
            m_IsModify = True
            dgvCylinder(mCol, mRow).Value = Mid$(tmpText, 1, 10)
            If tmpText <> "" Then
                If dgvCylinder(4, mRow).Value Is DBNull.Value Then
                    dgvCylinder(4, mRow).Value = Format(Today, "Short Date")
                End If
                ' Parsing runs only when the text equals the selected list item; otherwise
                ' iGasCount becomes 6, so InletUpdate's reset loop (6 To 5) does nothing.
                If cmbCylinder.SelectedIndex <> -1 AndAlso cmbCylinder.Items(cmbCylinder.SelectedIndex) = tmpText Then
                    dgvCylinder(2, mRow).Value = g_Setting.PartNo(cmbCylinder.SelectedIndex)
                    dgvCylinder(5, mRow).Value = True
                    Dim unit As String = "need"
                    Dim chemical As String = ""
                    Dim concentration As String = ""
                    Dim gasTexts() As String = Split(tmpText, "/")
                    Dim CurName As String = ""
                    ' Each "/"-separated part fills one gas slot, e.g. "CO/H2S" fills slots 0 and
                    ' 1 and leaves iGasCount at 2.
                    For cp As Integer = 0 To gasTexts.Length - 1
                        g_ClsOther.PickupNumeric(gasTexts(cp), chemical, concentration, unit)
                        CurName = CurName & chemical & " "
                        Dim tmpCyl As strCylinderGas
                        tmpCyl.GasName = g_ClsOther.ChemicalFormula(Trim$(chemical))
                        tmpCyl.concentration = CSng(Trim$(concentration))
                        tmpCyl.unit = Trim$(unit)
                        tmpCyl.allowance = 0
                        m_EditCylinderGas(tmpRow, cp) = tmpCyl
                        iGasCount += 1
                        ' Stops after the sixth part, keeping writes within slots 0 to 5.
                        If iGasCount > 5 Then Exit For
                    Next
                    If iGasCount < 5 Then iGasCount = gasTexts.Length
                    ' Shows the chemical names joined by spaces, cut to 10 characters, e.g. "CO
                    ' H2S ".
                    cmbCylinder.Text = Microsoft.VisualBasic.Left(CurName, 10)
                    dgvCylinder(mCol, mRow).Value = cmbCylinder.Text
                Else
                    iGasCount = 6
                End If
            Else
                Call ClearCylinderName(mCol, mRow)
                iGasCount = 0
            End If
            Call isExpiration(4, mRow)
            Call InletUpdate(iGasCount, tmpRow)
        End If
        cmbCylinder.Visible = False
        Call dgvCylinder_SelectionChanged(sender, e)
    End Sub

    Private Sub ClearCylinderName(ByVal mCol As Integer, ByVal mRow As Integer)
        dgvCylinder(mCol, mRow).Value = ""
        dgvCylinder(2, mRow).Value = ""
        dgvCylinder(3, mRow).Value = ""
        dgvCylinder(5, mRow).Value = False
        ' Inlet combo item n+1 stands for grid row n, so a combo still pointing at the cleared row
        ' falls back to item 0.
        If cmbICgas1.SelectedIndex = mRow + 1 Then cmbICgas1.SelectedIndex = 0
        If cmbICgas2.SelectedIndex = mRow + 1 Then cmbICgas2.SelectedIndex = 0
        If cmbICgas3.SelectedIndex = mRow + 1 Then cmbICgas3.SelectedIndex = 0
        If cmbICbase.SelectedIndex = mRow + 1 Then cmbICbase.SelectedIndex = 0
    End Sub

    Private Sub InletUpdate(ByVal gc As Integer, ByVal cylinder As Integer)
        ' Builds a padded row label, e.g. row index 2 gives " 3:".
        Dim cRow As String = CStr(mRow + 1).PadLeft(2) & ":"

        cmbICgas1.Items(mRow + 1) = cRow & dgvCylinder(mCol, mRow).Value
        cmbICgas2.Items(mRow + 1) = cRow & dgvCylinder(mCol, mRow).Value
        cmbICgas3.Items(mRow + 1) = cRow & dgvCylinder(mCol, mRow).Value
        cmbICbase.Items(mRow + 1) = cRow & dgvCylinder(mCol, mRow).Value

        Dim str As strCylinderGas
        ' Resets slots gc through 5: gc 0 clears all six slots, and gc 2 keeps the two parsed
        ' gases.
        For index As Integer = gc To 5
            str.GasName = ""
            str.concentration = "0"
            str.unit = "vol%"
            str.allowance = 0

            m_EditCylinderGas(cylinder, index) = str
        Next
    End Sub

End Class
