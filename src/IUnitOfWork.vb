''' <summary>
''' Exposes one read-only flag, IsGoingToSameUnitOfWork, only to code within this assembly.
''' </summary>
Friend Interface IUnitOfWork
	ReadOnly Property IsGoingToSameUnitOfWork() As Boolean
End Interface
