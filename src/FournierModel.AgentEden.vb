Imports System.Data.SqlServerCe

Partial Public Class FournierModel
    'this class extends FUTUREmodels to incorporate the API to AgentEden for bulding and importing FOURNIER modesl

#Region "Create In Eden"
    Public Sub GenerateModelInEden()

    End Sub
#End Region
#Region "Database management"
    Sub AddToDatabase()

    End Sub
#End Region
End Class
