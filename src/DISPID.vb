''' <summary>
''' Values are the DISPIDs the WebBrowser control raises for these events.
''' </summary>
Public Enum DISPID
  ''' <summary>
  ''' Before a new window is opened, this event provides a URL whose opening may be 
  ''' delayed until the event returns, and an output parameter indicating 
  ''' whether the WebBrowser ActiveX control will navigate into the new window or not.
  ''' </summary>
  NEWWINDOW2 = &HFB

  ''' <summary>
  ''' This event fires when an error occurs during navigation.
  ''' </summary>
  NAVIGATERROR = &H10F
End Enum
