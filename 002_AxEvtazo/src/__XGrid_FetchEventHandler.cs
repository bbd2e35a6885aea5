namespace AxEvtazo {
    using System;
    using Evtazo;


    /// <summary>
    ///Delegate type for handling events.
    ///</summary>
    
    public delegate void __XGrid_FetchEventHandler(object sender,  __XGrid_FetchEvent e);
}
