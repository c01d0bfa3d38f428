Imports System.ComponentModel

''' <summary>
''' Table of FlexVisio = Visio FileVersion Values
''' Visio 2000 = 6, Visio 2002 = 10, Visio 2003 = 11, Visio 2007 = 12, Visio 2010 = 14, Visio 2013 = 15, Visio 2016 = 16, Visio 2019 & Visio 365 = 17
''' </summary>
Public Enum SwFlexVisioFileVersion

    ''' <summary>
    ''' NotInstalled is -1, below every real version, and Unknown is 0.
    ''' </summary>
    <Description("Not Installed")>
    NotInstalled = -1

    <Description("Unknown")>
    Unknown = 0

    ''' <summary>
    ''' Values follow the file version numbers in the summary. 7 to 9 and 13 have no member, so
    ''' casting them gives an unnamed value.
    ''' </summary>
    <Description("Visio 2000")>
    Version2000 = 6

    <Description("Visio 2002")>
    Version2002 = 10

    <Description("Visio 2003")>
    Version2003 = 11

    <Description("Visio 2007")>
    Version2007 = 12

    <Description("Visio 2010")>
    Version2010 = 14

    <Description("Visio 2013")>
    Version2013 = 15

    <Description("Visio 2016 / Visio 2019 / Visio 365")>
    Version2016 = 16

    <Description("Visio 2019 / Visio 365")>
    Version2019_365 = 17

End Enum
