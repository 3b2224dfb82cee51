' Defines enums for an on/off toggle, connection states and meeting actions; the Description
' attributes from the imported System.ComponentModel attach a snake_case text key to each action.
Imports System.ComponentModel

Namespace Support
Public Enum ToggleState
    Inactive
    Active
End Enum

Public Enum ConnectionState
    Idle
    Connecting
    Connected
    Reconnecting
    Disconnected
    Failed
    Closed
    ''' <summary>
    ''' Values follow declaration order from zero, so InRoom is 7, after Closed.
    ''' </summary>
    InRoom
End Enum

Public Enum MeetingControl
    <Description("raise_hand")> RaiseHand
    <Description("webcam_on")> WebcamOn
    <Description("mic_on")> MicOn
    <Description("mic_off")> MicOff
    <Description("voice_activate")> VoiceActivate
    <Description("private_message")> PrivateMessage
End Enum
End Namespace
