' Builds an indent report ready for printing. CreatePrint hands the class's DataSet to
' LoadIndentData, pads its first table with blank rows up to twenty, builds a store header from
' the Store table, fills header cells from the Indent table, and binds the detail cells to
' IndentDetail columns. ErrorCheck is updated as each stage starts, so any exception is rethrown
' as an ApplicationException that names the last stage reached.
Imports System.Text
Imports Fennoren.Print.AbstractIndent
''' <summary>
''' Provides functionality to Print Indent Transaction for Convenience Store. Inherited from Indent print  
''' </summary>
Public Class ElteRia
    Inherits IndentPrint
    Dim DS As New DataSet
    Dim ClientName As String
    Dim RIndent As IndentReport
    Dim Pc As Integer
    ''' <summary>
    ''' Stage marker from "1" to "6". It is set just before each stage and appended to the rethrown
    ''' error message.
    ''' </summary>
    Dim ErrorCheck As String = ""

    Public Overrides Function CreatePrint() As Object
        Try
            ErrorCheck = "1"

            RIndent = New IndentReport
            LoadIndentData(DS)

            ErrorCheck = "2"

            Dim count As Integer = DS.Tables(0).Rows.Count


            Dim i As Integer
            Pc = count Mod 20
            ' Padding example: with 7 rows, the loop adds 13 empty rows so the table holds 20.
            ' With 20 or more rows, nothing is added.
            If count < 20 Then
                For i = 1 To 20 - count

                    Dim rr As DataRow = DS.Tables(0).NewRow

                    DS.Tables(0).Rows.Add(rr)
                Next
            End If

            ErrorCheck = "3"


            Dim bTitle As New StringBuilder
            ' Each Store field is appended only when it is neither DBNull nor empty. AndAlso keeps
            ' the string comparison from running on DBNull. Address lines end with a comma and a
            ' line break, and the brand name ends with only a line break.
            If (Not IsDBNull(DS.Tables("Store").Rows(0).Item("StoreBrandName")) AndAlso DS.Tables("Store").Rows(0).Item("StoreBrandName") <> "") Then

                bTitle.Append((DS.Tables("Store").Rows(0).Item("StoreBrandName")) & vbNewLine)

            End If
            If (Not IsDBNull(DS.Tables("Store").Rows(0).Item("Address1")) AndAlso DS.Tables("Store").Rows(0).Item("Address1") <> "") Then

                bTitle.Append((DS.Tables("Store").Rows(0).Item("Address1")) & "," & vbNewLine)

            End If
            If (Not IsDBNull(DS.Tables("Store").Rows(0).Item("Address2")) AndAlso DS.Tables("Store").Rows(0).Item("Address2") <> "") Then

                bTitle.Append((DS.Tables("Store").Rows(0).Item("Address2")) & "," & vbNewLine)

            End If
            If (Not IsDBNull(DS.Tables("Store").Rows(0).Item("Address3")) AndAlso DS.Tables("Store").Rows(0).Item("Address3") <> "") Then

                bTitle.Append((DS.Tables("Store").Rows(0).Item("Address3")) & "," & vbNewLine)

            End If
            If (Not IsDBNull(DS.Tables("Store").Rows(0).Item("CityName")) AndAlso DS.Tables("Store").Rows(0).Item("CityName") <> "") Then

                bTitle.Append((DS.Tables("Store").Rows(0).Item("CityName")))

                ' Pincode is checked only when a city is present. It is joined to the city with a
                ' hyphen and no trailing break, so the header ends with "City-Pincode".
                If Not IsDBNull(DS.Tables("Store").Rows(0).Item("Pincode")) AndAlso DS.Tables("Store").Rows(0).Item("Pincode") <> "" Then

                    bTitle.Append(("-") & DS.Tables("Store").Rows(0).Item("Pincode"))
                End If

            End If

            ErrorCheck = "4"

            RIndent.cellType.Text = (Type)
            RIndent.lblTitle.Text = bTitle.ToString
            ' The indent number is composed as series, store abbreviation and transaction number,
            ' separated by "/ " after a leading ": ".
            RIndent.cellIndentNo.Text = ": " & TransactionSeries & "/ " & DS.Tables("Store").Rows(0).Item("StoreAbbrevation") & "/ " & TransactionNumber
            RIndent.cellDate.Text = ": " & DS.Tables("Indent").Rows(0).Item("IndentDate")
            RIndent.cellFromStore.Text = ": " & (DS.Tables("Indent").Rows(0).Item("StoreName"))
            ' When the warehouse name is missing or empty, cellToStore keeps whatever text the
            ' report already had.
            If Not IsDBNull(DS.Tables("Indent").Rows(0).Item("WarehouseName")) AndAlso DS.Tables("Indent").Rows(0).Item("WarehouseName") <> "" Then


                RIndent.cellToStore.Text = ": " & (DS.Tables("Indent").Rows(0).Item("WarehouseName"))
            End If
            RIndent.cellRemarks.Text = ": " & (DS.Tables("Indent").Rows(0).Item("Remarks"))
            ErrorCheck = "5"

            RIndent.DataSource = DS
            RIndent.DataMember = "IndentDetail"


            ' Each binding path is qualified as "IndentDetail.Column" against the same DataSet
            ' that is set as DataSource, so the cells follow the report's detail rows.
            RIndent.cellSNo.DataBindings.Add("Text", DS, "IndentDetail.Sno")
            RIndent.cellCode.DataBindings.Add("Text", DS, "IndentDetail.AlternateProductCodes")
            RIndent.CellEANCode.DataBindings.Add("Text", DS, "IndentDetail.EANCode")
            RIndent.cellItemDesc.DataBindings.Add("Text", DS, "IndentDetail.ProductName")
            RIndent.cellUnit.DataBindings.Add("Text", DS, "IndentDetail.Unit")
            RIndent.cellVat.DataBindings.Add("Text", DS, "IndentDetail.VAT")
            RIndent.cellStock.DataBindings.Add("Text", DS, "IndentDetail.StockInHand")
            RIndent.cellRate.DataBindings.Add("Text", DS, "IndentDetail.MRP")
            RIndent.cellValue.DataBindings.Add("Text", DS, "IndentDetail.MRPValue")
            RIndent.cellStatus.DataBindings.Add("Text", DS, "IndentDetail.Remarks")
            RIndent.cellPendingQty.DataBindings.Add("Text", DS, "IndentDetail.PendingQty")
            RIndent.cellSentQty.DataBindings.Add("Text", DS, "IndentDetail.Sent")
            RIndent.cellQty.DataBindings.Add("Text", DS, "IndentDetail.IndentQuantity")


            ErrorCheck = "6"


            Return RIndent

        Catch ex As Exception
            ' For example, a failure while building the header ends in " ErrChk : 3". The original
            ' exception is not kept as the inner exception, only its message.
            Throw New ApplicationException(ex.Message & " ErrChk : " & ErrorCheck)
        End Try
    End Function

End Class
