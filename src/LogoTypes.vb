''' <summary>
''' The codes of ProfileFunctions.LogoSupportImageType that LogoForm tests: Bmp takes only bitmaps,
''' GifPng every format and Jpeg only JPEG (see IsPjSupportBMP and the other support checks).
''' </summary>
Public Enum ImageSupportType As Integer
    Bmp = ProfileFunctions.LogoSupportImageTypeVal.OnlyBitmap
    GifPng = ProfileFunctions.LogoSupportImageTypeVal.ALL
    Jpeg = ProfileFunctions.LogoSupportImageTypeVal.OnlyJpeg
End Enum

''' <summary>
''' The code of ProfileSubFunctions.LogoSupportImageSize for the 64k limit.
''' </summary>
Public Enum LogoSupportImageSize As Integer
    SizeLimit64k = ProfileSubFunctions.LogoSupportImageSizeVal.OneSector
End Enum

''' <summary>
''' The code of ProfileFunctions.LogoRestrict for sides that must be multiples of two.
''' </summary>
Public Enum LogoRestrict As Integer
    MultipleTwo = ProfileFunctions.LogoRestrictVal.MultipleLimit
End Enum
