namespace JALREFEN.Enumerations
{
    /// <summary>
    /// Values are implicitly numbered from 0 in declaration order, so inserting a member shifts
    /// every later value.
    /// </summary>
    public enum QuaneVelEnumDeviceUseCase
    {
        ID_DOWNLOAD,        //+d
        ID_UPLOAD,          //+u
        ID_CONNECT,         //+c
        ID_DELETE,          //+D
        ID_VISIBLE,         //+v
        ID_FRAMECOMMUNICTION,//+f
        ID_EXCHANGENODE,    //+e
        ID_SCAN_UPLOAD,     //+s
        ID_IS_GENERIC,      //+g
    }
}
