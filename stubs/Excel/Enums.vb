' Stand-in for Excel's interop assembly: the enumerations and constants the add-in uses, with Excel's values.

Public Enum Constants
    xlSolid = 1
    xlAutomatic = -4105
    xlContext = -5002
    xlRight = -4152
End Enum

Public Enum XlMousePointer
    xlDefault = -4143
    xlWait = 2
End Enum

Public Enum XlCellType
    xlCellTypeLastCell = 11
End Enum

Public Enum XlLookAt
    xlPart = 2
End Enum

Public Enum XlFindLookIn
    xlFormulas = -4123
End Enum

Public Enum XlSearchOrder
    xlByRows = 1
    xlByColumns = 2
End Enum

''' <summary>
''' This stub keeps only xlPrevious; Excel's XlSearchDirection also has xlNext, with the value 1.
''' </summary>
Public Enum XlSearchDirection
    xlPrevious = 2
End Enum

Public Enum XlReferenceStyle
    xlA1 = 1
End Enum

Public Enum XlFormatConditionType
    xlCellValue = 1
End Enum

Public Enum XlFormatConditionOperator
    xlGreater = 5
    xlLess = 6
    xlGreaterEqual = 7
End Enum

Public Enum XlConditionValueTypes
    xlConditionValueLowestValue = 1
    xlConditionValueHighestValue = 2
    xlConditionValuePercent = 3
End Enum

Public Enum XlDataBarFillType
    xlDataBarFillGradient = 1
End Enum

Public Enum XlDataBarNegativeColorType
    xlDataBarColor = 0
End Enum

Public Enum XlDataBarBorderType
    xlDataBarBorderSolid = 1
End Enum

Public Enum XlDataBarAxisPosition
    xlDataBarAxisAutomatic = 0
End Enum

Public Enum XlIconSet
    xl5Arrows = 14
End Enum
