''' <summary>
''' Values of the paper-mode column lPAPR_MODE (MSD, RRK_EX): 0 front side only, 1 both sides.
''' </summary>
Public Enum PAPR_MODE As Integer
    OmoteOfly = 0
    UraOmote = 1
End Enum
