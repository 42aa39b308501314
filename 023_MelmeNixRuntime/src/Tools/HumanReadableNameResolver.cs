/*
 * Maps bus category identifiers, written as GUID strings, to display names and passes anything
 * unknown back unchanged. Matching uses the upper-cased text, so lower-case input finds the same
 * entry. The input must still be the bare hyphenated form: braces, surrounding spaces or any other
 * layout fall through to the default. Several names differ only by a suffix or spelling because
 * they belong to distinct identifiers.
 */
namespace MelmeNix.Runtime.Tools
{
    using System.Diagnostics.CodeAnalysis;
    using System.Globalization;

    /// <summary>
    /// Resolves named references to known human readable text.
    /// </summary>
    internal static class HumanReadableNameResolver
    {
        /// <summary>
        /// Resolves a bus category ID to a well known bus name.
        /// </summary>
        /// <param name="busCategory">The bus category ID.</param>
        /// <returns>A well known bus name if well known Id otherwise the Id itself.</returns>
        [SuppressMessage("Microsoft.Maintainability", "CA1502:AvoidExcessiveComplexity", Justification = "Suppression is OK here because it is only a huge switch statement that causes this rule to apply.")]
        internal static string GetWellKnownNameForBusCategory(string busCategory)
        {
            // Null input returns null at once instead of reaching ToUpper, so callers get null
            // back rather than an exception.
            if (busCategory == null)
            {
                return null;
            }

            // normalize category name
            var category = busCategory.ToUpper(CultureInfo.InvariantCulture);

            // Worked example: "036d1498-387b-11d4-86e1-00e0987270b9" becomes
            // "036D1498-387B-11D4-86E1-00E0987270B9" and hits the case returning "HART". String
            // switch labels compare by ordinal equality. The invariant upper-casing is what lets
            // mixed-case input match, and a label written with lower-case hex digits could never
            // be reached.
            switch (category)
            {
                case "0000AA10-77F6-480A-84B7-4E4D9A880702":
                    return "TCP Service";               // TCP-Service

                case "002B6E08-4C08-443E-8A8F-769D3EB12066":
                    return "S-BUS Service";             // S-Bus-Service

                // These four labels and the three that follow share the same last four groups and
                // differ only in the first. A one-character slip in that group therefore selects a
                // different name or the default without any error.
                case "036D1497-387B-11D4-86E1-00E0987270B9":
                    return "Profibus DP/V0";            // Profibus DP/V0

                case "036D1498-387B-11D4-86E1-00E0987270B9":
                    return "HART";                      // HART

                case "036D1499-387B-11D4-86E1-00E0987270B9":
                    return "Profibus DP/V1";            // Profibus DP/V1

                // Kept apart from the "Modbus Serial" entry further down; the two identifiers give
                // different names.
                case "036D1500-387B-11D4-86E1-00E0987270B9":
                    return "Modbus Serial (obsolete)";  // Modbus Serial (obsolete)

                case "036D1691-387B-11D4-86E1-00E0987270B9":
                    return "Fieldbus FF H1";            // Fieldbus FF H1

                case "036D1692-387B-11D4-86E1-00E0987270B9":
                    return "Fieldbus FF HSE";           // Fieldbus FF HSE

                case "036D1693-387B-11D4-86E1-00E0987270B9":
                    return "Fieldbus FF Standard Block Protocol";   // Fieldbus FF Standard Block Protocol

                case "03E96860-A071-11D5-8D66-00C04F56B929":
                    return "S900 internal bus";         // S900 internal bus

                case "06556D03-448B-4E1C-AD96-1805E3D8CCC6":
                    return "Jumpflex";                  // Jumpflex

                // The later case for "780272A7-…" returns the same text. The returned name alone
                // cannot tell those two categories apart.
                case "089BB2BC-B75A-11DB-8314-0800200C9A66":
                    return "CIP (CompoNet)";            // CIP (CompoNet)

                case "0BC475F1-2CED-443E-9832-AA617D6ABEEA":
                    return "metsoDNA Gateway Protocol";   // metsoDNA Gateway Protocol

                case "19B91472-EDB9-4E8C-BB61-516EEC79C1C0":
                    return "CIP (DeviceNet)";           // CIP (DeviceNet)

                case "1D8F925C-3E7E-4965-B924-935E4723C23E":
                    return "BL Service Ethernet";       // BL Service Ethernet

                case "2C4CD8B8-D509-4ECB-94A7-019F12569C8B":
                    return "IO-Link";                   // IO-Link

                case "3B0709A4-037D-4D97-AA7F-29145B95CEC2":
                    return "IS1Bus";                    // IS1Bus

                case "41188A3E-FFBD-4400-BCDA-5DC075C16A97":
                    return "Wireless Communication";    // WirelessCommunication

                case "41AC4930-B617-11D4-9393-004033A0F806":
                    return "VVO Protocol";              // VVO Protocol

                case "46D48ACC-B446-4C5C-9CCC-7D5FCEB3C11C":
                    return "XN Service";                // XN Service

                case "4DC39ED6-C0A3-41D3-9DCD-CEBEF869F53D":
                    return "Profibus DP/V2";            // Profibus DP/V2

                case "59629A40-285F-11DB-A98B-0800200C9A66":
                    return "Modbus Serial";             // Modbus Serial

                case "59629A41-285F-11DB-A98B-0800200C9A66":
                    return "Modbus TCP";                // Modbus TCP

                case "5ACF9421-8950-4D76-845D-0DBA019A4944":
                    return "CANopen";                   // CANopen

                case "5E1A79B2-28DF-4E74-899A-A702283424D6":
                    return "EPS";                       // EPS

                case "64DB607B-965C-420B-BB19-93FAE10279D5":
                    return "SERCOS III";                // Sercos III

                case "654060E6-89FD-448F-94DA-64AB87E83777":
                    return "S-BUS";                     // S-BUS

                case "655D3F69-B757-4236-8E80-B0F78023B1DD":
                    return "INTERBUS PCP";              // INTERBUS-PCP

                case "6CD80F51-019D-4E60-AEAC-B10144943B4B":
                    return "CIP (EtherNet/IP)";         // CIP (Ethernet/IP)

                case "6E5319E6-AC07-4B80-8C55-4A336F765FD7":
                    return "BL Service";                // BL-Service

                case "72727294-7A91-479C-9D24-3EF833B433C9":
                    return "HMMS (HMM16/HMS16)";        // HMMS

                case "780272A7-033C-4184-A0C4-1A1B7129ED2D":
                    return "CIP (CompoNet)";            // CIP (CompoNet)

                case "79079A7E-FF25-4709-ADB9-8AF16A4FFF82":
                    return "INTERBUS";                  // Interbus

                // Separate from the plain "IO-Link" entry, so code comparing returned names should
                // expect both strings.
                case "7B748F89-0031-4DF6-AC12-75FE534AB53D":
                    return "IO-Link (Draft)";           // IO-Link-Draft

                case "7DF0B480-D17B-4C35-BFD4-0E6E1832D12A":
                    return "ISS";                       // ISS

                // From here on the cases have no trailing comments; the returned literal is the
                // whole mapping for each label.
                case "8163CAB9-488D-4E11-B8FE-BF00236251AF":
                    return "1797";

                case "8818C01B-CE81-43D4-8C1E-FBB6181CD563":
                    return "BL20 ModulBus";

                case "90F15C58-7EFA-4565-B572-246C19BBBB85":
                    return "ModuleBus";

                // "ASI" here and "AS-i" further down are separate entries with different
                // identifiers and spellings.
                case "9AF09744-3B1F-4791-82AF-EC253B10C68E":
                    return "ASI";

                case "A000F979-A677-4129-83C9-32BD2DDD4B2F":
                    return "FDS Port";

                case "A47EF450-7F86-4A76-847B-6CE33142711A":
                    return "XN Modulbus";

                case "A830EDDA-4258-481B-A7C0-1871E7601CC5":
                    return "BL67 ModulBus";

                case "A8587013-712F-11D5-B115-005004692273":
                    return "Protocol Backplane";

                case "AC2ACA47-61D5-49F4-BD91-5A7CCB806E20":
                    return "HS Ethernet/IP (CIP)";

                case "AE7A38B5-9284-4854-8033-A3F3A2344ED1":
                    return "X2XLink";

                // Pairs with "HMMS (HMM16/HMS16)" above; the suffix is the only difference in the
                // returned text.
                case "B777E80C-498B-499F-883A-4A53CA2F0E75":
                    return "HMMS (Elcon)";

                case "B92B2F70-8B06-48F9-AF38-4B48FE860CDA":
                    return "BL DeviceNet";

                case "BA7B5AC1-4570-452A-829B-D12E15A793BA":
                    return "excom Communication";

                case "C290CE23-62EA-478C-97F2-97EFEC602E05":
                    return "CIP (ControlNet)";

                case "D66FAAD6-6C7F-4811-B841-450A576BB9CE":
                    return "DEO Fieldbus";

                case "DFC98364-DAB8-493B-BB92-23B3F92FEBCD":
                    return "ProfiNet IO";

                case "E0C4EF38-1CB7-4E15-8B6F-F4CD5E290F2D":
                    return "FOXCOM";

                // The labels are not strictly sorted (E9FB… comes before E758…). Order does not
                // change matching, but C# rejects duplicate labels at compile time. Search the
                // whole list before adding an identifier.
                case "E9FB279E-F273-42D0-8242-84867E422213":
                    return "AS-i";

                case "E7584C3F-B457-404D-AC58-CFEB3D3245BB":
                    return "P2P";

                case "F3D5F96F-BB67-4210-9A8A-0D98B4C426DA":
                    return "EtherCAT";

                // Unknown identifiers return the caller's original string, not the upper-cased
                // copy. For example, "abc" comes back as "abc", so the result can be shown as a
                // fallback label.
                default:
                    return busCategory;
            }
        }
    }
}
