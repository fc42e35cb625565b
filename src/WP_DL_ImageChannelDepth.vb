''' <summary>
''' Two channel depths: Depth8 has value 0 and Depth16 has value 1.
''' </summary>
Public Enum WP_DL_ImageChannelDepth
    Depth8
    Depth16
End Enum
