' Stand-in for the maker's cspModCommon library (not served): what the programs set up once at
' start.
Imports System.Reflection
Imports cspModels.Cs2002
Imports Dapper

Namespace cspModCommon

    Public Class Bootstrapper

        ''' <summary>
        ''' Tells Dapper how the columns of the clinic tables map onto the models: the name after
        ''' the table prefix, underscores removed, case ignored (op_auto -> Auto, op_y_symd -> YSymd,
        ''' ot_ymd -> Ymd).
        ''' </summary>
        Public Shared Sub Initialize()
            For Each model As Type In {GetType(Operation), GetType(Ot)}
                SqlMapper.SetTypeMap(model, New CustomPropertyTypeMap(model, AddressOf ColumnProperty))
            Next
        End Sub

        Private Shared Function ColumnProperty(model As Type, column As String) As PropertyInfo
            Dim name As String = column.Substring(column.IndexOf("_"c) + 1).Replace("_", "")
            Return model.GetProperty(name, BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.IgnoreCase)
        End Function

    End Class

End Namespace
