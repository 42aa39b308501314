/*
 * Maps up to three diagnosis octets to one project-node diagnosis state by testing bit groups in a
 * fixed order of severity. The order is failure, then check function, out of specification and
 * maintenance required, with diagnosis active as the default. A missing octet counts as 0, so a
 * null or short array gives diagnosis active unless a present octet has one of the tested bits
 * set.
 */
namespace PWDO_FDT.DiagnosisScan
{
    using JALREFEN.Enumerations;

    /// <summary>
    /// The diagnosis state of a device from the diagnosis octets it reports (Octet1..Octet3): the
    /// most severe condition set wins.
    /// </summary>
    internal static class clsDiagnosisState
    {
        private const Octet1 CFAILURE1 = Octet1.DIA_HW_ELECTR | Octet1.DIA_HW_MECH | Octet1.DIA_MEM_CHKSUM |
                                         Octet1.DIA_MEASUREMENT | Octet1.DIA_NOT_INIT | Octet1.DIA_INIT_ERR;
        private const Octet1 COUTOFSPEC1 = Octet1.DIA_TEMP_MOTOR | Octet1.DIA_TEMP_ELECTR;
        private const Octet2 CFAILURE2 = Octet2.DIA_ZERO_ERR | Octet2.DIA_SUPPLY | Octet2.IDENT_NUMBER_VIOLATION;

        internal static QuaneVelEnumProjectNodeDiagnosisState GetState(byte[] octets)
        {
            Octet1 o1 = (Octet1)Get(octets, 0);
            Octet2 o2 = (Octet2)Get(octets, 1);
            Octet3 o3 = (Octet3)Get(octets, 2);

            // The order settles ties. For example, o1 with the motor temperature bit and o3 with
            // the maintenance alarm returns FAILURE, not OUT_OF_SPECIFICATION.
            if ((o1 & CFAILURE1) != 0 || (o2 & CFAILURE2) != 0 || (o3 & Octet3.DIA_MAINTENANCE_ALARM) != 0)
                return QuaneVelEnumProjectNodeDiagnosisState.FAILURE;
            if ((o2 & Octet2.DIA_CONF_INVAL) != 0 || (o3 & Octet3.DIA_FUNCTION_CHECK) != 0)
                return QuaneVelEnumProjectNodeDiagnosisState.CHECK_FUNCTION;
            if ((o1 & COUTOFSPEC1) != 0 || (o3 & Octet3.DIA_INV_PRO_COND) != 0)
                return QuaneVelEnumProjectNodeDiagnosisState.OUT_OF_SPECIFICATION;
            if ((o2 & Octet2.DIA_MAINTAINANCE) != 0 || (o3 & Octet3.DIA_MAINTENANCE_DEMANDED) != 0)
                return QuaneVelEnumProjectNodeDiagnosisState.MAINTENANCE_REQUIRED;
            return QuaneVelEnumProjectNodeDiagnosisState.DIAGNOSIS_ACTIVE;
        }

        private static int Get(byte[] octets, int index)
        {
            // Bytes past index 2 are ignored. For an array of length 1, octets 1 and 2 read as 0.
            return octets != null && index < octets.Length ? octets[index] : 0;
        }
    }
}
