''' <summary>
''' Declares an empty interface that requires nothing of any type implementing it.
''' </summary>
Friend Interface IReservoir
End Interface
