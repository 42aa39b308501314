namespace MelmeNix.Runtime.Exceptions
{
    /// <summary>
    ///    Preudo enum structure that lists all HRESULT that are used in the OEM container interfaces.
    /// </summary>
    public struct HRESULTS
    {
        //Public Constants

        /// <summary>
        /// The run time frame internal exception.
        /// </summary>
        public const int RuntimeFrameException = unchecked((int)0x80040001);

        /// <summary>
        /// The invalid DTM state exception.
        /// </summary>
        public const int InvalidDTMStateException = unchecked((int)0x80040002);

        /// <summary>
        /// The invalid XML exception.
        /// </summary>
        public const int InvalidXMLException = unchecked((int)0x80040003);

        /// <summary>
        /// The invalid data access mode exception.
        /// </summary>
        public const int InvalidDataAccessModeException = unchecked((int)0x80040004);


        /// <summary>
        /// The DTM exception.
        /// </summary>
        public const int DTMException = unchecked((int)0x80040064);

        /// <summary>
        /// The DTM not installed exception.
        /// </summary>
        public const int DTMNotInstalledException = unchecked((int)0x80040065);

        /// <summary>
        /// The DTM start exception.
        /// </summary>
        public const int DTMStartException = unchecked((int)0x80040066);

        /// <summary>
        /// The DTM online request exception.
        /// </summary>
        public const int DTMOnlineRequestException = unchecked((int)0x80040067);

        /// <summary>
        /// The DTM offline request exception.
        /// </summary>
        public const int DTMOfflineRequestException = unchecked((int)0x80040068);

        /// <summary>
        /// The DTM upload parameter exception.
        /// </summary>
        public const int DTMUploadParameterException = unchecked((int)0x80040069);

        /// <summary>
        /// The DTM download parameter exception.
        /// </summary>
        public const int DTMDownloadParameterException = unchecked((int)0x8004006A);

        /// <summary>
        /// The DTM cancel operation exception.
        /// </summary>
        public const int DTMCancelOperationException = unchecked((int)0x8004006B);

        /// <summary>
        /// The DTM dispose exception.
        /// </summary>
        public const int DTMDisposeException = unchecked((int)0x8004006C);

        /// <summary>
        /// The DTM active x dispose exception.
        /// </summary>
        public const int DTMActiveXDisposeException = unchecked((int)0x8004006D);

        /// <summary>
        /// The DTM delete exception.
        /// </summary>
        public const int DTMDeleteException = unchecked((int)0x8004006E);

        /// <summary>
        /// The DTM function not supported exception.
        /// </summary>
        public const int DTMFunctionNotSupportedException = unchecked((int)0x8004006F);

        /// <summary>
        /// The DTM scan request exception.
        /// </summary>
        public const int DTMScanRequestException = unchecked((int)0x80040070);

        /// <summary>
        /// The DTM language not supported exception.
        /// </summary>
        public const int DTMLanguageNotSupportedException = unchecked((int)0x80040071);

        /// <summary>
        /// The DTM address setting excpetion.
        /// </summary>
        public const int DTMAddressSettingExcpetion = unchecked((int)0x80040072);

        /// <summary>
        /// The DTM data list read exception.
        /// </summary>
        public const int DTMDataListReadException = unchecked((int)0x80040073);

        /// <summary>
        /// The DTM data read exception.
        /// </summary>
        public const int DTMDataReadException = unchecked((int)0x80040074);

        /// <summary>
        /// The DTM data write exception.
        /// </summary>
        public const int DTMDataWriteException = unchecked((int)0x80040075);

        /// <summary>
        /// The DTM invalid operation exception.
        /// </summary>
        public const int DTMInvalidOperationException = unchecked((int)0x80040076);

        /// <summary>
        /// The DTM cancel not accepted exception.
        /// </summary>
        public const int DTMCancelNotAcceptedException = unchecked((int)0x80040077);


        /// <summary>
        /// The topology validate exception.
        /// </summary>
        public const int TopologyValidateException = unchecked((int)0x800400C8);

        /// <summary>
        /// The topology validate fit exception.
        /// </summary>
        public const int TopologyValidateFitException = unchecked((int)0x800400C9);

        /// <summary>
        /// The topology validate add exception.
        /// </summary>
        public const int TopologyValidateAddException = unchecked((int)0x800400CA);

        /// <summary>
        /// The topology validate remove exception.
        /// </summary>
        public const int TopologyValidateRemoveException = unchecked((int)0x800400CB);
        
        /// <summary>
        /// The DB adapter record access exception.
        /// </summary>
        public const int DBAdapterRecordAccessException = unchecked((int)0x800400CC);
        
        /// <summary>
        /// The topology validate reposition exception.
        /// </summary>
        public const int TopologyValidateRepositionException = unchecked((int)0x800400CD);
        

        /// <summary>
        /// The DB adapter record read exception.
        /// </summary>
        public const int DBAdapterRecordReadException = unchecked((int)0x8004012C);

        /// <summary>
        /// The DB adapter record write exception.
        /// </summary>
        public const int DBAdapterRecordWriteException = unchecked((int)0x8004012D);

        /// <summary>
        /// The DB adapter record lock exception.
        /// </summary>
        public const int DBAdapterRecordLockException = unchecked((int)0x8004012E);


        //Public constants that are applicable in different areas		

        /// <summary>
        /// The COM interface marshal exception.
        /// </summary>
        public const int COMInterfaceMarshalException = unchecked((int)0x80040190);

    }

}
