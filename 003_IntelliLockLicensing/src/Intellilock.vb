' Declares two enumerations. LicenseStatus names the possible results of a license check, and
' LicenseLocation names where a license is kept. Every member has an explicit integer value, so
' reordering members or inserting new ones does not change existing numbers.
Option Explicit On

Imports System.Drawing.Design
Imports System.IO.IsolatedStorage
Imports System.Security.Cryptography
Imports Microsoft.Win32
Imports System.Runtime.InteropServices
Imports System.Management


''' <summary>
''' LicenseStatus runs through consecutive values from 0 to 13 and has no Flags attribute, so each
''' status is one exclusive result rather than a combination of bits.
''' </summary>
<System.Reflection.ObfuscationAttribute(Exclude:=True, StripAfterObfuscation:=True, ApplyToMembers:=True)> _
Enum LicenseStatus
    ''' <summary>
    ''' NotChecked is 0, the default value of any LicenseStatus field or variable that has not been
    ''' assigned, so a status read before any check reads as NotChecked.
    ''' </summary>
    <System.Reflection.ObfuscationAttribute(Exclude:=True, StripAfterObfuscation:=False)> _
    NotChecked = 0
    <System.Reflection.ObfuscationAttribute(Exclude:=True, StripAfterObfuscation:=False)> _
    Licensed = 1
    <System.Reflection.ObfuscationAttribute(Exclude:=True, StripAfterObfuscation:=False)> _
    EvaluationMode = 2
    <System.Reflection.ObfuscationAttribute(Exclude:=True, StripAfterObfuscation:=False)> _
    EvaluationExpired = 3
    <System.Reflection.ObfuscationAttribute(Exclude:=True, StripAfterObfuscation:=False)> _
    LicenseFileNotFound = 4
    <System.Reflection.ObfuscationAttribute(Exclude:=True, StripAfterObfuscation:=False)> _
    HardwareNotMatched = 5
    <System.Reflection.ObfuscationAttribute(Exclude:=True, StripAfterObfuscation:=False)> _
    InvalidSignature = 6
    <System.Reflection.ObfuscationAttribute(Exclude:=True, StripAfterObfuscation:=False)> _
    ServerValidationFailed = 7
    <System.Reflection.ObfuscationAttribute(Exclude:=True, StripAfterObfuscation:=False)> _
    Deactivated = 8
    <System.Reflection.ObfuscationAttribute(Exclude:=True, StripAfterObfuscation:=False)> _
    Reactivated = 9
    <System.Reflection.ObfuscationAttribute(Exclude:=True, StripAfterObfuscation:=False)> _
    FloatingLicenseUserExceeded = 10
    <System.Reflection.ObfuscationAttribute(Exclude:=True, StripAfterObfuscation:=False)> _
    FloatingLicenseServerError = 11
    <System.Reflection.ObfuscationAttribute(Exclude:=True, StripAfterObfuscation:=False)> _
    FullVersionExpired = 12
    <System.Reflection.ObfuscationAttribute(Exclude:=True, StripAfterObfuscation:=False)> _
    FloatingLicenseServerTimeout = 13
End Enum

''' <summary>
''' LicenseLocation has three consecutive values, 0 to 2.
''' </summary>
<System.Reflection.ObfuscationAttribute(Exclude:=True, StripAfterObfuscation:=True, ApplyToMembers:=True)> _
Enum LicenseLocation
    ''' <summary>
    ''' Inbuilt is 0, so an unassigned LicenseLocation defaults to Inbuilt.
    ''' </summary>
    <System.Reflection.ObfuscationAttribute(Exclude:=True, StripAfterObfuscation:=False)> _
    Inbuilt = 0
    <System.Reflection.ObfuscationAttribute(Exclude:=True, StripAfterObfuscation:=False)> _
    ExternalAssembly = 1
    <System.Reflection.ObfuscationAttribute(Exclude:=True, StripAfterObfuscation:=False)> _
    HDD = 2
End Enum
