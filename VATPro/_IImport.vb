''' <summary>
''' Implementers supply result data through the passed ListView; ByRef also lets them replace the
''' control.
''' </summary>
Friend Interface _IImport
    Sub GetResData(ByRef lv As ListView)
End Interface
