/*
 * Packages the values of one TAPI event so they can travel to handlers as EventArgs. Each property
 * is a plain get and set over its own field, with no checks or conversion, so the object holds
 * exactly what its creator assigns.
 */
using System;

namespace WindowsMobile
{
    /// <summary>
    /// 	<para>
    /// 		Provides data for a TAPI event.
    /// 	</para>
    /// </summary>
    public class TapiArgs : EventArgs
    {
        /// <summary>
        /// Reads as UnKnown until a creator assigns Message.
        /// </summary>
        TapiMessage message = TapiMessage.UnKnown;
        int device;
        int callbackInstance;
        /// <summary>
        /// Raw integers whose meaning varies with the message; they default to zero and nothing
        /// here interprets them.
        /// </summary>
        int param1, param2, param3;
        /// <summary>
        /// Both addresses start empty rather than null, so reading one that was never set yields
        /// empty text; a setter can still store null.
        /// </summary>
        string caller = string.Empty;
        string called = string.Empty;

        /// <summary>The TAPI device handle.</summary>
        public int hDevice
        {
            set
            {
                device = value;
            }
            get
            {
                return device;
            }
        }
        public TapiMessage Message
        {
            set
            {
                message = value;
            }
            get
            {
                return message;
            }
        }
        /// <summary>
        /// Kept as a bare int and handed back unchanged to whoever reads it.
        /// </summary>
        public int dwCallbackInstance
        {
            set
            {
                callbackInstance = value;
            }
            get
            {
                return callbackInstance;
            }
        }
        /// <summary>1st parameter of the event.</summary>
        public int dwParam1
        {
            set
            {
                param1 = value;
            }
            get
            {
                return param1;
            }
        }
        /// <summary>2nd parameter of the event.</summary>
        public int dwParam2
        {
            set
            {
                param2 = value;
            }
            get
            {
                return param2;
            }
        }
        /// <summary>3rd parameter of the event.</summary>
        public int dwParam3
        {
            set
            {
                param3 = value;
            }
            get
            {
                return param3;
            }
        }

        public string CallerAddress
        {
            set
            {
                caller = value;
            }
            get
            {
                return caller;
            }
        }

        public string CalledAddress
        {
            set
            {
                called = value;
            }
            get
            {
                return called;
            }
        }

    }
}
