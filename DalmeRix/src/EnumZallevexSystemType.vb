''' <summary>
''' Numbers the kinds of Zallevex system, with zero meaning unidentified.
''' </summary>
Public Enum EnumZallevexSystemType
    Unidentified = 0
    Market_Control = 1
    Travel_Control = 2
    Clinics_Manager = 3
    Sales_Control = 4
    HR_WebPortal = 5
End Enum
