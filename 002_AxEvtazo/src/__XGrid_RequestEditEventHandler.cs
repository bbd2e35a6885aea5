namespace AxEvtazo {
    using System;
    using Evtazo;


    /// <summary>
    ///Delegate type for handling events.
    ///</summary>
    
    public delegate void __XGrid_RequestEditEventHandler(object sender,  __XGrid_RequestEditEvent e);
}
