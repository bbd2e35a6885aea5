namespace AxEvtazo {
    using System;
    using Evtazo;


    /// <summary>
    ///Delegate type for handling events.
    ///</summary>
    
    public delegate void __XDate_KeyDownEventHandler(object sender,  __XDate_KeyDownEvent e);
}
