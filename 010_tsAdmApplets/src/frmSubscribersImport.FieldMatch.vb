Partial Class frmSubscribersImport

    Partial Private Class FieldMatch

        ''' <summary>
        ''' The table a destination field is written to: the abonent row (the default), its phone
        ''' number (DN) or its cost center (department).
        ''' </summary>
        Public Enum DestinationTableKind
            Abonent = 0
            DN = 1
            CostCenter = 2
        End Enum

    End Class

End Class
