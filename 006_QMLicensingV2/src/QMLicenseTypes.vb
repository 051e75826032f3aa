''' <summary>
''' Where a licence is kept. HOS, LicenseBySoftware, dp and qmItemBank are the names the
''' Health Outcomes Scoring Software 5.0 program passes; all stand for its own location.
''' </summary>
Public Enum QMLicenseTypes
    ScoringAPIv2
    ScoringSoftwareV2
    ScoringSoftwareV3
    ScoringSoftwareV4
    ScoringSoftwareV45
    ScoringSoftwareV5
    HOS = ScoringSoftwareV5
    LicenseBySoftware = ScoringSoftwareV5
    dp = ScoringSoftwareV5
    qmItemBank = ScoringSoftwareV5
End Enum
