''' <summary>
''' The slots of the ring's data component (strings in the name variables, numbers in the number
''' variables). The type tag sits in slot 1 and the unique ID in slot 2, where GetUniqueIDOfComponent
''' and isAnIronPROHolderRing read them.
''' </summary>
Public Class IPROConstParts
    Public Enum DataVariables
        eyeValDesSystem = 0
        eyeValTypePart = 1
        eyeEnumIDComp = 2
        eyeValDesPartCode = 3
        eyeNumComponents = 4
        eyeEnumTypeComponent = 5
        eyeEnumAutoPN = 6
        eyeEnumIDNormative = 7
        eyeEnumDirection = 8
        eyeEnumOffset = 9
        eyeArrD1 = 10
        eyeArrD2 = 11
        eyeStrNormative = 12
        eyeStrCodMeasure = 13
        eyeStrDataFile = 14
        eyeStrMaterialCode = 15
        eyeStrFileMaterial = 16
        eyeStrNormDescr = 17
        eyeValUsePrefix = 18
        eyeValPrefix = 19
        eyeEnumUnit = 20
    End Enum
End Class
