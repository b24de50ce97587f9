Imports System.Runtime.InteropServices
Namespace TwainLib
''' <summary>
''' Short matches the 16-bit CAP_ identifiers of the TWAIN interface.
''' </summary>
Friend Enum TwCap As Short
    [XferCount] = &H1
    [ICompression] = &H100
    [IPixelType] = &H101
    [IUnits] = &H102
    [IXferMech] = &H103
    'http://pub2.visionbib.com/Processing%20Software/Software/WinSD472/WinSD/TwainHeaderFiles/twain.h

End Enum

' Wert kommt aus twain.h
Friend Enum TwOn As Short
    ''' <summary>
    ''' Container type codes that describe how a capability value is laid out.
    ''' </summary>
    [Array] = &H3
    [Enum] = &H4
    [One] = &H5
    [Range] = &H6

    ''' <summary>The source will set to use whatever default the use is using himself.</summary>
    [DontCare] = -1
End Enum

''' <summary>Values representing DG_ values in the TWAIN DSM.</summary>
<Flags()>
Friend Enum TwDG As Short
    '''<summary>Data Group that represents control, this is most likely all you will ever use.</summary>
    Control = &H1
    '''<summary>Data Group that represents images, this is the only other 'honest' Data Group you can interface with.</summary>
    Image = &H2
    '''<summary>Data Group that represents audio.</summary>
    Audio = &H4
End Enum


''' <summary>Win32 message to send to a source.</summary>
''' <remarks>Modified for new event style message queue.</remarks>
<StructLayout(LayoutKind.Sequential, Pack:=2)>
Friend Structure TwEvent
    ''' <summary>Holds a pointer to data the source and application share.</summary>
    ''' <remarks>
    ''' This parameter is used to pass a windows message from the source to the app.
    ''' This is the pointer to the message.
    ''' </remarks>
    Public EventPtr As IntPtr

    ''' <summary>If the message came from a event callback, it contains the event number.</summary>
    ''' <remarks>
    ''' If the app returned NotDSEvent to this event but recognizes the message,
    ''' do not dispatch the message to the app's message handlers. If the app does
    ''' not recognize the message, always return NotDSEvent. Windows may send
    ''' additional, app-defined events to the DSM. If the DSM relays an event to
    ''' the Application it will wait until the source returns NotDSEvent to process
    ''' the event. Therefore, any app-defined messages MUST be directed to non-application
    ''' windows, otherwise the application will go into a loop. Source designers should wait
    ''' to receive a MSG_CLOSEDSOK before closing their user interface, as there may be
    ''' some steps that take place before the interface can be safely destroyed.
    ''' </remarks>
    Public Message As Short
End Structure

''' <summary>
''' Result of classifying a window message. Not (-1) means the message is no TWAIN event, and Null
''' (0) means it was one but needs no action.
''' </summary>
Public Enum TwainCommand
    ''' <summary>No command.</summary>
    [Not] = -1
    ''' <summary>A NOP to do nothing.</summary>
    [Null] = 0
    ''' <summary>The Source is initiating a data transfer.</summary>
    [TransferReady] = 1
    ''' <summary>The user has asked to stop the scan/acquisition process.</summary>
    [CloseRequest] = 2
    ''' <summary>Same as MSG_CLOSEREQ except that it instructs the application to cancel any pending imagegroup with respect to the source.</summary>
    [CloseOk] = 3
    ''' <summary>Source is asking the Application to query the DAT_DEVICEEVENT capability.</summary>
    [DeviceEvent] = 4
End Enum
End Namespace
