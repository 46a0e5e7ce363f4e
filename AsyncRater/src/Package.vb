' Defines the numeric risk package codes that a quote request selects from.
Imports AsyncRater.RenvarexRaterService

Friend Enum Package
    E10 = 10
    Necessary = 11
    ProtectClassic = 12
    Enhanced = 21
    ProtectExtra = 22
    Absolute = 31
    ProtectPremium = 32
End Enum
