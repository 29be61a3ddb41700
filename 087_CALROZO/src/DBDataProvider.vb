''' <summary>
''' A button-like CSchalter control that, when clicked, runs one action on its DBConnection, picked
''' by Mode, and greys itself out through _locked when that action cannot run. A press goes through
''' ProcessDownEvent, which shows the pressed state. ProcessUpEvent clears that state and raises
''' OnClick only for a release inside the control. OnClick dispatches to the connection and then
''' reports EingabeErfolgt(Feldnummer). Aktualisieren recomputes _locked from the connection's
''' state. While _locked is set, press visuals and clicks are ignored, and IndexSetzen reports 1
''' instead of 0.
''' </summary>
Public Class DBDataProvider
  Inherits CSchalter

  Private _DBConnection As DBConnection
  
  Public Property DBConnection() As DBConnection
    Get
      Return Me._DBConnection
    End Get
    Set(ByVal Value As DBConnection)
      Me._DBConnection = Value
    End Set
  End Property


  Private _mode As DBProviderMode
  Public Property Mode() As DBProviderMode
    Get
      Return Me._mode
    End Get
    Set(ByVal Value As DBProviderMode)
      If (Value <> Me._mode) Then
        Me._mode = Value
      End If
    End Set
  End Property


  Private _locked As Boolean
  ''' <summary>
  ''' A pending TouchDownHandled flag is consumed here: that one mouse-down is skipped and the flag
  ''' is reset, so the next mouse-down is processed normally.
  ''' </summary>
  Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
    If Not MyBase.TouchDownHandled Then
      Me.ProcessDownEvent(e)
    Else
      MyBase.TouchDownHandled = False
    End If
  End Sub

  ''' <summary>
  ''' Unlike ProcessUpEvent, this releases the pressed look but never raises OnClick.
  ''' </summary>
  Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
    SetzeSystemEreignisMaustaste(e)

    MyBase.SetMouseUpStatus()

    ' While locked, the pressed flag is left as it is and no repaint is requested.
    If Not _locked Then
      Me.bMouseDown = False
      Invalidate()
    End If
  End Sub


  ''' <summary>
  ''' The base mouse-down status is set even while locked; only the pressed visual depends on
  ''' _locked.
  ''' </summary>
  Public Overrides Sub ProcessDownEvent(ByVal e As System.Windows.Forms.MouseEventArgs)
    MyBase.SetMouseDownStatus()

    If Not _locked Then
      Me.bMouseDown = True
      Invalidate()
    End If
  End Sub


  Public Overrides Sub ProcessUpEvent(ByVal e As System.Windows.Forms.MouseEventArgs)

    SetzeSystemEreignisMaustaste(e)

    MyBase.SetMouseUpStatus()

    If Not _locked Then

      Me.bMouseDown = False
      Invalidate()

      ' Coordinates are relative to the control, so a release at X = Width or Y = Height counts as
      ' outside and gives no click.
      If ((((e.X >= 0) AndAlso (e.Y >= 0)) AndAlso (e.X < MyBase.Width)) AndAlso (e.Y < MyBase.Height)) AndAlso MyBase.IsEnabled Then
        Me.OnClick(New EventArgs)
      End If

    End If
  End Sub


  Protected Overrides Sub OnClick(ByVal e As System.EventArgs)

    ' Nothing runs when the control is locked, has no connection, or the connection is busy; in
    ' those cases EingabeErfolgt is not reported either.
    If Not _locked Then
      If (Me._DBConnection IsNot Nothing) Then
        If Not Me._DBConnection.DBBusy Then
          Select Case Me._mode
            Case DBProviderMode.Query
              Me._DBConnection.FetchData()
            Case DBProviderMode.AcceptChanges
              Me._DBConnection.AcceptChanges()
            Case DBProviderMode.NewRecord
              Me._DBConnection.AddNewRecord()
            Case DBProviderMode.NextRecord
              Me._DBConnection.NextRecord()
            Case DBProviderMode.PreviousRecord
              Me._DBConnection.PreviousRecord()
            Case DBProviderMode.FirstRecord
              Me._DBConnection.FirstRecord()
            Case DBProviderMode.LastRecord
              Me._DBConnection.LastRecord()
            Case DBProviderMode.DeleteRecord
              Me._DBConnection.DeleteRecord()
            Case DBProviderMode.DiscardChanges
              Me._DBConnection.DiscardChanges()
          End Select
          EingabeErfolgt(Me.Feldnummer)
        End If
      End If
    End If
  End Sub


  Public Overrides Sub Aktualisieren()
    Try
      Dim locked As Boolean = False
      ' With no connection, or while the connection is busy, the control is locked whatever the
      ' mode is.
      If ((Me._DBConnection IsNot Nothing) AndAlso Not Me._DBConnection.DBBusy) Then
        Select Case Me._mode
          Case DBProviderMode.Query
            locked = Me._DBConnection.DBBusy
          Case DBProviderMode.AcceptChanges, DBProviderMode.DiscardChanges
            locked = Not (Me._DBConnection.HasChanges AndAlso Not Me._DBConnection.DBBusy)
          Case DBProviderMode.NewRecord
            locked = Not Me._DBConnection.CanAddNewRecord
          Case DBProviderMode.NextRecord, DBProviderMode.LastRecord
            locked = Not Me._DBConnection.NextValuesAvailable
          Case DBProviderMode.PreviousRecord, DBProviderMode.FirstRecord
            locked = Not Me._DBConnection.PreviousValuesAvailable
          Case DBProviderMode.DeleteRecord
            locked = Not Me._DBConnection.CanDeleteRecord
        End Select
      Else
        locked = True
      End If

      ' The control repaints only when the locked state actually changes. If any step throws, the
      ' catch leaves _locked unchanged.
      If (locked <> Me._locked) Then
        Me._locked = locked
        Me.Invalidate()
      End If

    Catch ex As Exception
    End Try
  End Sub

  ''' <summary>
  ''' Returns 1 while locked and 0 otherwise; arr is not read.
  ''' </summary>
  Protected Overrides Function IndexSetzen(ByVal arr As Array) As Int16
    If Me._locked Then Return 1
    Return 0
  End Function

End Class
