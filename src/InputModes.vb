''' <summary>
''' Splits a mode bit set into separate Short fields that are 1 when their bit is set and 0
''' otherwise, ready for JSON serialization. When the KeepCellFormat setting is on, KeepCellFormat
''' is 1 and the RemoveSpace bit is cleared before the bits are read, so RemoveSpace is then 0.
''' </summary>
Class InputModes
    Public Number, LowerCase, RemoveSpace, KeepCellFormat, Continuous As Short

    Public Sub New(modeFlags As mduExcel.eMODE_FLAG)
        If My.Settings.KeepCellFormat Then
            KeepCellFormat = 1
            modeFlags = modeFlags And Not mduExcel.eMODE_FLAG.RemoveSpace
        Else
            KeepCellFormat = 0
        End If
        Me.Number = CType(If((modeFlags And mduExcel.eMODE_FLAG.NumberOnly) = 0, 0, 1), Short)
        Me.LowerCase = CType(If((modeFlags And mduExcel.eMODE_FLAG.LowerCase) = 0, 0, 1), Short)
        Me.RemoveSpace = CType(If((modeFlags And mduExcel.eMODE_FLAG.RemoveSpace) = 0, 0, 1), Short)
        Me.Continuous = CType(If((modeFlags And mduExcel.eMODE_FLAG.Continuous) = 0, 0, 1), Short)

    End Sub

End Class
