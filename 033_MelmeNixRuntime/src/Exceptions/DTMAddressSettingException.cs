using System;
using System.Runtime.Serialization;

namespace MelmeNix.Runtime.Exceptions
{
    /// <summary>
    /// Raised when the bus addresses of DTMs could not be set; carries one error info for each DTM whose address was not
    /// taken.
    /// </summary>
    [Serializable]
    public class DTMAddressSettingException : DTMException
    {
        public DTMAddressSettingException(object sender, string dtmId, string message, AddressSettingErrorInfo[] errorInfos)
            : this(sender, dtmId, message, errorInfos, null)
        {
        }

        /// <summary>An address setting failure without per-device error information (FDT 1.2).</summary>
        public DTMAddressSettingException(object sender, string dtmId, string message)
            : this(sender, dtmId, message, null, null)
        {
        }

        public DTMAddressSettingException(object sender, string dtmId, string message, AddressSettingErrorInfo[] errorInfos, Exception innerException)
            : base(sender, dtmId, message, innerException)
        {
            ErrorInfos = errorInfos ?? new AddressSettingErrorInfo[0];
        }

        protected DTMAddressSettingException(SerializationInfo info, StreamingContext context) : base(info, context) { }

        public AddressSettingErrorInfo[] ErrorInfos { get; private set; }

        /// <summary>Why the address of one DTM was not set.</summary>
        [Serializable]
        public class AddressSettingErrorInfo
        {
            public AddressSettingErrorInfo(string settingResult, string errorDescription, string dtmSystemTag)
            {
                SettingResult = settingResult;
                ErrorDescription = errorDescription;
                DtmSystemTag = dtmSystemTag;
            }

            public string SettingResult { get; private set; }

            public string ErrorDescription { get; private set; }

            public string DtmSystemTag { get; private set; }
        }
    }
}
