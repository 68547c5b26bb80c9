namespace AxEWDRAWLib {
    
    /// <summary>
    /// _DAdrawEvents_GetProcInfoEventHandler delegate
    /// </summary>
    public delegate void _DAdrawEvents_GetProcInfoEventHandler(object sender, AxEWDRAWLib._DAdrawEvents_GetProcInfoEvent e);
    
    /// <summary>
    /// _DAdrawEvents_KeyDownEventHandler delegate
    /// </summary>
    public delegate void _DAdrawEvents_KeyDownEventHandler(object sender, AxEWDRAWLib._DAdrawEvents_KeyDownEvent e);
    
    /// <summary>
    /// _DAdrawEvents_KeyUpEventHandler delegate
    /// </summary>
    public delegate void _DAdrawEvents_KeyUpEventHandler(object sender, AxEWDRAWLib._DAdrawEvents_KeyUpEvent e);
    
    /// <summary>
    /// _DAdrawEvents_MouseDownEventHandler delegate
    /// </summary>
    public delegate void _DAdrawEvents_MouseDownEventHandler(object sender, AxEWDRAWLib._DAdrawEvents_MouseDownEvent e);
    
    /// <summary>
    /// _DAdrawEvents_MouseDownOverEventHandler delegate
    /// </summary>
    public delegate void _DAdrawEvents_MouseDownOverEventHandler(object sender, AxEWDRAWLib._DAdrawEvents_MouseDownOverEvent e);
    
    /// <summary>
    /// _DAdrawEvents_MouseMoveEventHandler delegate
    /// </summary>
    public delegate void _DAdrawEvents_MouseMoveEventHandler(object sender, AxEWDRAWLib._DAdrawEvents_MouseMoveEvent e);
    
    /// <summary>
    /// _DAdrawEvents_MouseUpEventHandler delegate
    /// </summary>
    public delegate void _DAdrawEvents_MouseUpEventHandler(object sender, AxEWDRAWLib._DAdrawEvents_MouseUpEvent e);
    
    /// <summary>
    /// _DAdrawEvents_ViewKeyDownEventHandler delegate
    /// </summary>
    public delegate void _DAdrawEvents_ViewKeyDownEventHandler(object sender, AxEWDRAWLib._DAdrawEvents_ViewKeyDownEvent e);
    
    /// <summary>
    /// _DAdrawEvents_ViewKeyUpEventHandler delegate
    /// </summary>
    public delegate void _DAdrawEvents_ViewKeyUpEventHandler(object sender, AxEWDRAWLib._DAdrawEvents_ViewKeyUpEvent e);
    
    /// <summary>
    /// _DAdrawEvents_ViewMouseDownEventHandler delegate
    /// </summary>
    public delegate void _DAdrawEvents_ViewMouseDownEventHandler(object sender, AxEWDRAWLib._DAdrawEvents_ViewMouseDownEvent e);
    
    /// <summary>
    /// _DAdrawEvents_ViewMouseMoveEventHandler delegate
    /// </summary>
    public delegate void _DAdrawEvents_ViewMouseMoveEventHandler(object sender, AxEWDRAWLib._DAdrawEvents_ViewMouseMoveEvent e);
    
    /// <summary>
    /// _DAdrawEvents_ViewMouseUpEventHandler delegate
    /// </summary>
    public delegate void _DAdrawEvents_ViewMouseUpEventHandler(object sender, AxEWDRAWLib._DAdrawEvents_ViewMouseUpEvent e);
}
