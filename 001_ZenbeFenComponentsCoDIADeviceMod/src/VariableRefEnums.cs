/*
 * Supplies the fixed choice lists for a set of device parameters. Each class implements
 * IEDDEnumerationListProvider and pairs a nested uint enum of raw codes with a GetList method.
 * GetList wraps each code in an EnumListItem that also carries a zero-based position and a
 * LocalizedString label from the DeviceModelResources set. The classes share no state and can be
 * called in any order, and every call to GetList builds a new array and a new EnumItemsList. The
 * position in each entry follows the order of the array, not the numeric order of the codes, so
 * adding or reordering items needs care.
 */
namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B
{
    using System.Linq;
    using CoDIA.Extension.EDDDataTypes.List;
    using CoDIA.Extension.EDDDataTypes.ListItem;
    using CoDIA.Extension.Frameworks.EDDDataObjects.Attributes;
    using CoDIA.Infrastructure.Localization;

    /// <summary>
    /// A two-choice list whose codes both lie above 0x8000, with Cancel at position 0 and Start at
    /// position 1.
    /// </summary>
    public class CancelStart_ENUM16 : IEDDEnumerationListProvider
    {
        /// <summary>
        /// The underlying type is uint, so each member reaches EnumListItem through a plain cast;
        /// both values fit in 16 bits.
        /// </summary>
        public enum CancelStart_ENUM16_List : uint
        {
            CancelStart_Cancel = 0x8037,
            CancelStart_Start = 0x8186,
        }
        /// <summary>
        /// Builds a new list on every call; the first integer of each EnumListItem is its position,
        /// counted 0 then 1 in array order.
        /// </summary>
        public EnumItemsList GetList()
        {
            return new EnumItemsList(new IEnumListItem[]{
                new EnumListItem(0,(uint)CancelStart_ENUM16_List.CancelStart_Cancel, new LocalizedString("DeviceModelResources","Cancel","a4e702e6-0fd9-5578-7275-4c7d644d4499","Cancel") ), 
new EnumListItem(1,(uint)CancelStart_ENUM16_List.CancelStart_Start, new LocalizedString("DeviceModelResources","Start","d5e706f7-a96d-5578-7285-5f70735c378d","Start") )
            });
        }
    }

    /// <summary>
    /// A three-choice list where position and code disagree for two of the entries.
    /// </summary>
    public class CaptureMode_ENUM8 : IEDDEnumerationListProvider
    {
        /// <summary>
        /// Members are declared as 0x0, 0x2, 0x1, the same order GetList uses, rather than in
        /// numeric order.
        /// </summary>
        public enum CaptureMode_ENUM8_List : uint
        {
            CaptureMode_Disable = 0x0,
            /// <summary>
            /// Code 0x2 sits at position 1 in GetList, so its position and its code differ.
            /// </summary>
            CaptureMode_EnabledFromBackMessage = 0x2,
            CaptureMode_EnabledFromDevice = 0x1,
        }
        /// <summary>
        /// Trace: position 0 holds code 0x0 (Off), position 1 holds code 0x2 (Burst network), and
        /// position 2 holds code 0x1 (Master network). Position 1 and code 1 therefore name
        /// different entries, and the same holds for 2.
        /// </summary>
        public EnumItemsList GetList()
        {
            return new EnumItemsList(new IEnumListItem[]{
                new EnumListItem(0,(uint)CaptureMode_ENUM8_List.CaptureMode_Disable, new LocalizedString("DeviceModelResources","Off","d1e500fb-827b-4769-7276-5482624a44a1","Off") ), 
new EnumListItem(1,(uint)CaptureMode_ENUM8_List.CaptureMode_EnabledFromBackMessage, new LocalizedString("DeviceModelResources","EnableFromBack","fd776a65-3142-f047-2f4a-0f452827a200","Burst network") ), 
new EnumListItem(2,(uint)CaptureMode_ENUM8_List.CaptureMode_EnabledFromDevice, new LocalizedString("DeviceModelResources","EnableFromDevice","1e4f7b72-3425-2349-3f40-1eb5d1b59f0d","Master network") )
            });
        }
    }

    /// <summary>
    /// A five-choice list: one Off entry plus four coating entries.
    /// </summary>
    public class CoatingMode_ENUM16 : IEDDEnumerationListProvider
    {
        /// <summary>
        /// Off uses 0x80EC, the same code as the Off members of CurrentAdjustMode and
        /// CurrentInputSelector; the four coating codes run consecutively from 0x6C7 to 0x6CA.
        /// </summary>
        public enum CoatingMode_ENUM16_List : uint
        {
            CoatingMode_Off = 0x80EC,
            /// <summary>
            /// The first of four adjacent codes; each later coating member adds one, up to 0x6CA.
            /// </summary>
            CoatingMode_CoatingPure = 0x6C7,
            CoatingMode_CoatingAnalysis = 0x6C8,
            CoatingMode_CoatingEmpty = 0x6C9,
            CoatingMode_CoatingExternal = 0x6CA,
        }
        /// <summary>
        /// The coating keys contain spaces and a UniversalFiller_ prefix and are passed to
        /// LocalizedString exactly as written. The key Off also appears in other lists, each time
        /// with a different third argument.
        /// </summary>
        public EnumItemsList GetList()
        {
            return new EnumItemsList(new IEnumListItem[]{
                new EnumListItem(0,(uint)CoatingMode_ENUM16_List.CoatingMode_Off, new LocalizedString("DeviceModelResources","Off","728a9597-827b-4769-7281-517560374c93","Off") ), 
new EnumListItem(1,(uint)CoatingMode_ENUM16_List.CoatingMode_CoatingPure, new LocalizedString("DeviceModelResources","UniversalFiller_Pure detection","98dbdb6f-4121-2b45-4efa-31494b23fd72","Pure detection") ), 
new EnumListItem(2,(uint)CoatingMode_ENUM16_List.CoatingMode_CoatingAnalysis, new LocalizedString("DeviceModelResources","UniversalFiller_Coating analysis","35c6abce-d4d4-89b8-a40e-383b6020356f","Coating analysis") ), 
new EnumListItem(3,(uint)CoatingMode_ENUM16_List.CoatingMode_CoatingEmpty, new LocalizedString("DeviceModelResources","UniversalFiller_Empty analysis","9ad7dbe4-6e3a-e145-4c60-39034a212247","Empty analysis") ), 
new EnumListItem(4,(uint)CoatingMode_ENUM16_List.CoatingMode_CoatingExternal, new LocalizedString("DeviceModelResources","UniversalFiller_Coating external","39d4c8da-c6c8-7ca9-9d0e-383b6020356f","Coating external") )
            });
        }
    }

    /// <summary>
    /// A four-choice list of command codes, all below 0x22.
    /// </summary>
    public class Command_ENUM8 : IEDDEnumerationListProvider
    {
        /// <summary>
        /// Each member name carries the decimal number of its code, so Cmd33 holds 0x21, which is
        /// 33.
        /// </summary>
        public enum Command_ENUM8_List : uint
        {
            Command_Cmd1 = 0x1,
            Command_Cmd3 = 0x3,
            Command_Cmd9 = 0x9,
            Command_Cmd33 = 0x21,
        }
        /// <summary>
        /// Every LocalizedString here gets a fifth argument of "-", unlike the four-argument calls
        /// used in most other lists. Positions 0 to 3 follow the ascending code order.
        /// </summary>
        public EnumItemsList GetList()
        {
            return new EnumItemsList(new IEnumListItem[]{
                new EnumListItem(0,(uint)Command_ENUM8_List.Command_Cmd1, new LocalizedString("DeviceModelResources","CommandX_1","cfdaf4c5-944f-5068-4491-2e7e6e5547a7","Command 1","-") ), 
new EnumListItem(1,(uint)Command_ENUM8_List.Command_Cmd3, new LocalizedString("DeviceModelResources","CommandX_3","cfdaf4c7-944f-5068-4691-2e7e6e5547a7","Command 3","-") ), 
new EnumListItem(2,(uint)Command_ENUM8_List.Command_Cmd9, new LocalizedString("DeviceModelResources","CommandX_9","cfdaf4cd-944f-5068-4c91-2e7e6e5547a7","Command 9","-") ), 
new EnumListItem(3,(uint)Command_ENUM8_List.Command_Cmd33, new LocalizedString("DeviceModelResources","CommandX_33","d9e6edf3-c782-5068-4665-4a527055539a","Command 33","-") )
            });
        }
    }

    /// <summary>
    /// A ten-choice list of conductivity units; the label of each entry is the unit symbol.
    /// </summary>
    public class Conductivity_ENUM16 : IEDDEnumerationListProvider
    {
        /// <summary>
        /// The codes are not in numeric order: the list starts at 0x6A1, and later members drop as
        /// low as 0x513. No two members share a code.
        /// </summary>
        public enum Conductivity_ENUM16_List : uint
        {
            Conductivity_nanoSiemens_per_centiMeter = 0x6A1,
            Conductivity_microSiemens_per_centiMeter = 0x610,
            Conductivity_microSiemens_per_Meter = 0x612,
            Conductivity_microSiemens_per_milliMeter = 0x517,
            Conductivity_milliSiemens_per_Meter = 0x611,
            Conductivity_milliSiemens_per_centiMeter = 0x516,
            Conductivity_Siemens_per_centiMeter = 0x60F,
            Conductivity_Siemens_per_Meter = 0x513,
            Conductivity_kiloSiemens_per_Meter = 0x515,
            Conductivity_megaSiemens_per_Meter = 0x514,
        }
        /// <summary>
        /// Positions 0 to 9 follow the declaration order. For example, position 0 carries 0x6A1
        /// (nS/cm) while position 7 carries 0x513 (S/m). The micro labels use the µ character
        /// directly in the string argument.
        /// </summary>
        public EnumItemsList GetList()
        {
            return new EnumItemsList(new IEnumListItem[]{
                new EnumListItem(0,(uint)Conductivity_ENUM16_List.Conductivity_nanoSiemens_per_centiMeter, new LocalizedString("DeviceModelResources","nanoSiemens_per_centiMeter","8ce8baf7-d0b3-83ba-e2ad-73a0bf968364","nS/cm") ), 
new EnumListItem(1,(uint)Conductivity_ENUM16_List.Conductivity_microSiemens_per_centiMeter, new LocalizedString("DeviceModelResources","microSiemens_per_centiMeter","f9d4cbdf-e4c7-78b5-bae4-9b988093abc1","µS/cm") ), 
new EnumListItem(2,(uint)Conductivity_ENUM16_List.Conductivity_microSiemens_per_Meter, new LocalizedString("DeviceModelResources","microSiemens_per_Meter","9dc8aed2-f3ca-7152-5771-1d343d2e2b65","µS/m") ), 
new EnumListItem(3,(uint)Conductivity_ENUM16_List.Conductivity_microSiemens_per_milliMeter, new LocalizedString("DeviceModelResources","microSiemens_per_milliMeter","f9d4cbdf-e4c7-78bf-bee2-93a28491a3c1","µS/mm") ), 
new EnumListItem(4,(uint)Conductivity_ENUM16_List.Conductivity_milliSiemens_per_Meter, new LocalizedString("DeviceModelResources","milliSiemens_per_Meter","9dc8aedb-edc4-7152-5771-1d3446282565","mS/m") ), 
new EnumListItem(5,(uint)Conductivity_ENUM16_List.Conductivity_milliSiemens_per_centiMeter, new LocalizedString("DeviceModelResources","milliSiemens_per_centiMeter","f9d4cbdf-e4c7-78b5-c3de-9598898da5c1","mS/cm") ), 
new EnumListItem(6,(uint)Conductivity_ENUM16_List.Conductivity_Siemens_per_centiMeter, new LocalizedString("DeviceModelResources","Siemens_per_centiMeter","a9b2b1d4-f2ac-9051-5a76-0d382b2d1689","S/cm") ), 
new EnumListItem(7,(uint)Conductivity_ENUM16_List.Conductivity_Siemens_per_Meter, new LocalizedString("DeviceModelResources","Siemens_per_Meter","3b646e69-8147-0c3d-4e5c-253d2cbeb016","S/m") ), 
new EnumListItem(8,(uint)Conductivity_ENUM16_List.Conductivity_kiloSiemens_per_Meter, new LocalizedString("DeviceModelResources","kiloSiemens_per_Meter","80d2d0e7-d74b-224b-645f-173d52221e62","kS/m") ), 
new EnumListItem(9,(uint)Conductivity_ENUM16_List.Conductivity_megaSiemens_per_Meter, new LocalizedString("DeviceModelResources","megaSiemens_per_Meter","82cecbd9-d74b-224b-645f-19394d141e62","MS/m") )
            });
        }
    }

    /// <summary>
    /// A five-choice list mixing an Off entry, two current points and two actions.
    /// </summary>
    public class CurrentAdjustMode_ENUM16 : IEDDEnumerationListProvider
    {
        /// <summary>
        /// Off shares code 0x80EC with the Off members of CoatingMode and CurrentInputSelector.
        /// 4_mA carries 0x800E and 20_mA carries 0x8006, so the larger current has the smaller
        /// code.
        /// </summary>
        public enum CurrentAdjustMode_ENUM16_List : uint
        {
            CurrentAdjustMode_Off = 0x80EC,
            CurrentAdjustMode_4_mA = 0x800E,
            CurrentAdjustMode_20_mA = 0x8006,
            CurrentAdjustMode_CalculateAdjust = 0x8035,
            CurrentAdjustMode_ResetDefault = 0x8116,
        }
        /// <summary>
        /// Only the two current entries, at positions 1 and 2, pass the extra "-" argument; Off,
        /// Calculate and Reset use the four-argument form.
        /// </summary>
        public EnumItemsList GetList()
        {
            return new EnumItemsList(new IEnumListItem[]{
                new EnumListItem(0,(uint)CurrentAdjustMode_ENUM16_List.CurrentAdjustMode_Off, new LocalizedString("DeviceModelResources","Off","d6ecf4f3-dcd6-4d79-86a6-387e654d4b8d","Off") ), 
new EnumListItem(1,(uint)CurrentAdjustMode_ENUM16_List.CurrentAdjustMode_4_mA, new LocalizedString("DeviceModelResources","4_mA","cff3d604-aacf-baba-86a6-387e654d4b72","4 mA","-") ), 
new EnumListItem(2,(uint)CurrentAdjustMode_ENUM16_List.CurrentAdjustMode_20_mA, new LocalizedString("DeviceModelResources","20_mA","a0e503e5-d5a2-7dd8-f3e7-387e654d4b70","20 mA","-") ), 
new EnumListItem(3,(uint)CurrentAdjustMode_ENUM16_List.CurrentAdjustMode_CalculateAdjust, new LocalizedString("DeviceModelResources","Calculate","335f5c8f-4f33-3644-c70b-a2f3d8c1aac4","Calculate") ), 
new EnumListItem(4,(uint)CurrentAdjustMode_ENUM16_List.CurrentAdjustMode_ResetDefault, new LocalizedString("DeviceModelResources","Reset","4af9fa19-bad5-b3da-fb13-acddb7b2bef5","Reset") )
            });
        }
    }

    /// <summary>
    /// A five-choice list; every code lies between 0x8016 and 0x80CC.
    /// </summary>
    public class CurrentFailSafeMode_ENUM16 : IEDDEnumerationListProvider
    {
        /// <summary>
        /// Min is declared before Max even though its code, 0x80CC, is higher than 0x80C2.
        /// </summary>
        public enum CurrentFailSafeMode_ENUM16_List : uint
        {
            CurrentFailSafeMode_Min = 0x80CC,
            CurrentFailSafeMode_Max = 0x80C2,
            CurrentFailSafeMode_Hold = 0x80A0,
            CurrentFailSafeMode_ActualValue = 0x8016,
            CurrentFailSafeMode_DefinedValue = 0x804D,
        }
        /// <summary>
        /// Hold is labelled with the key LastValidValue, so resource keys here cannot be derived
        /// from member names. Every entry passes "-" as a fifth argument.
        /// </summary>
        public EnumItemsList GetList()
        {
            return new EnumItemsList(new IEnumListItem[]{
                new EnumListItem(0,(uint)CurrentFailSafeMode_ENUM16_List.CurrentFailSafeMode_Min, new LocalizedString("DeviceModelResources","Min","cfd3fe13-daba-b5de-6693-51744e5750a3","Min.","-") ), 
new EnumListItem(1,(uint)CurrentFailSafeMode_ENUM16_List.CurrentFailSafeMode_Max, new LocalizedString("DeviceModelResources","Max","cfd3f61d-daba-ade8-6693-51744e5750a3","Max.","-") ), 
new EnumListItem(2,(uint)CurrentFailSafeMode_ENUM16_List.CurrentFailSafeMode_Hold, new LocalizedString("DeviceModelResources","LastValidValue","313b7a76-dfcc-98d1-d908-a7d5bac0b4f9","Last valid value","-") ), 
new EnumListItem(3,(uint)CurrentFailSafeMode_ENUM16_List.CurrentFailSafeMode_ActualValue, new LocalizedString("DeviceModelResources","ActualValue","4529656f-523b-2e2c-c700-c6d9ad98b318","Actual value","-") ), 
new EnumListItem(4,(uint)CurrentFailSafeMode_ENUM16_List.CurrentFailSafeMode_DefinedValue, new LocalizedString("DeviceModelResources","DefinedValue","36346970-4932-1341-325a-bde9b3b69409","Defined value","-") )
            });
        }
    }

    /// <summary>
    /// A nine-choice list of measured quantities, with Off at position 0.
    /// </summary>
    public class CurrentInputSelector_ENUM16 : IEDDEnumerationListProvider
    {
        /// <summary>
        /// Codes above 0x8000 (Off, VolumeFlow, MassFlow, StdVolumeFlow, Temperature) sit beside
        /// codes below 0x600 (FlowVelocity, Conductivity, CorrectedConductivity,
        /// ElectronicsTemperature).
        /// </summary>
        public enum CurrentInputSelector_ENUM16_List : uint
        {
            CurrentInputSelector_Off = 0x80EC,
            CurrentInputSelector_VolumeFlow = 0x8162,
            CurrentInputSelector_MassFlow = 0x80C1,
            CurrentInputSelector_StdVolumeFlow = 0x8145,
            CurrentInputSelector_FlowVelocity = 0x2C4,
            CurrentInputSelector_Conductivity = 0x46C,
            CurrentInputSelector_CorrectedConductivity = 0x57F,
            CurrentInputSelector_Temperature = 0x814D,
            CurrentInputSelector_ElectronicsTemperature = 0x412,
        }
        /// <summary>
        /// StdVolumeFlow is labelled with the key CorrectedVolumeFlow, and ElectronicsTemperature
        /// with ElectronicTemperature. Only the Temperature entry at position 7 passes the extra
        /// "-" argument.
        /// </summary>
        public EnumItemsList GetList()
        {
            return new EnumItemsList(new IEnumListItem[]{
                new EnumListItem(0,(uint)CurrentInputSelector_ENUM16_List.CurrentInputSelector_Off, new LocalizedString("DeviceModelResources","Off","e2e5e40b-e4d9-a2df-ed85-507b664b60ad","Off") ), 
new EnumListItem(1,(uint)CurrentInputSelector_ENUM16_List.CurrentInputSelector_VolumeFlow, new LocalizedString("DeviceModelResources","VolumeFlow","5853515a-575f-38de-cdf1-bff2c5a1cf1a","Volume flow") ), 
new EnumListItem(2,(uint)CurrentInputSelector_ENUM16_List.CurrentInputSelector_MassFlow, new LocalizedString("DeviceModelResources","MassFlow","4f555a06-f1ed-99e5-f6fc-afc8c7bed3f3","Mass flow") ), 
new EnumListItem(3,(uint)CurrentInputSelector_ENUM16_List.CurrentInputSelector_StdVolumeFlow, new LocalizedString("DeviceModelResources","CorrectedVolumeFlow","92c4d28b-4834-374b-6149-252e48283d53","Corrected volume flow") ), 
new EnumListItem(4,(uint)CurrentInputSelector_ENUM16_List.CurrentInputSelector_FlowVelocity, new LocalizedString("DeviceModelResources","FlowVelocity","4f555367-535e-1942-5d69-2de4dac4bff3","Flow velocity") ), 
new EnumListItem(5,(uint)CurrentInputSelector_ENUM16_List.CurrentInputSelector_Conductivity, new LocalizedString("DeviceModelResources","Conductivity","52543d89-5053-3253-6563-40e4dac4bff0","Conductivity") ), 
new EnumListItem(6,(uint)CurrentInputSelector_ENUM16_List.CurrentInputSelector_CorrectedConductivity, new LocalizedString("DeviceModelResources","CorrectedConductivity","aa9db1f8-bed6-95b0-a8d0-90a5b41d3988","Corrected conductivity") ), 
new EnumListItem(7,(uint)CurrentInputSelector_ENUM16_List.CurrentInputSelector_Temperature, new LocalizedString("DeviceModelResources","Temperature","50564f7c-4d5f-2e5e-4ef9-c5edcbaab413","Temperature","-") ), 
new EnumListItem(8,(uint)CurrentInputSelector_ENUM16_List.CurrentInputSelector_ElectronicsTemperature, new LocalizedString("DeviceModelResources","ElectronicTemperature","c1b4b0c6-bdc0-aab6-c89a-9ab9af79388a","Electronic temperature") )
            });
        }
    }

    /// <summary>
    /// A three-choice list whose member names differ from the labels shown for them.
    /// </summary>
    public class CurrentMeasuringMode_ENUM16 : IEDDEnumerationListProvider
    {
        /// <summary>
        /// Symmetry is shown as Forward/Reverse flow and PulsatingFlow as Reverse flow
        /// compensation, so the member name alone does not give the label.
        /// </summary>
        public enum CurrentMeasuringMode_ENUM16_List : uint
        {
            CurrentMeasuringMode_Standard = 0x8152,
            CurrentMeasuringMode_Symmetry = 0x821D,
            CurrentMeasuringMode_PulsatingFlow = 0x810C,
        }
        /// <summary>
        /// Positions 0, 1 and 2 carry 0x8152, 0x821D and 0x810C, and each LocalizedString gets "-"
        /// as its fifth argument.
        /// </summary>
        public EnumItemsList GetList()
        {
            return new EnumItemsList(new IEnumListItem[]{
                new EnumListItem(0,(uint)CurrentMeasuringMode_ENUM16_List.CurrentMeasuringMode_Standard, new LocalizedString("DeviceModelResources","ForwardFlow","484a2f85-5357-a8d8-fa09-b3c3d7a7d204","Forward flow","-") ), 
new EnumListItem(1,(uint)CurrentMeasuringMode_ENUM16_List.CurrentMeasuringMode_Symmetry, new LocalizedString("DeviceModelResources","ForwardReverseFlow","484a3b83-6644-1c5f-6064-20334fa7d204","Forward/Reverse flow","-") ), 
new EnumListItem(2,(uint)CurrentMeasuringMode_ENUM16_List.CurrentMeasuringMode_PulsatingFlow, new LocalizedString("DeviceModelResources","ReverseFlowCompensation","96bebdf3-cac7-7932-5e82-330744124367","Reverse flow compensation","-") )
            });
        }
    }

    /// <summary>
    /// A five-choice list of current ranges plus a fixed-current entry.
    /// </summary>
    public class CurrentOperatingMode_ENUM16 : IEDDEnumerationListProvider
    {
        /// <summary>
        /// 0_20_mA holds 0x8000, the lowest code here, and FixedCurrent holds 0x8088, the highest;
        /// the three 4 to 20 mA variants sit between them at 0x800A to 0x800D.
        /// </summary>
        public enum CurrentOperatingMode_ENUM16_List : uint
        {
            CurrentOperatingMode_4_20_mA_NAMUR = 0x800C,
            CurrentOperatingMode_4_20_mA_US = 0x800D,
            CurrentOperatingMode_4_20_mA = 0x800A,
            CurrentOperatingMode_0_20_mA = 0x8000,
            CurrentOperatingMode_FixedCurrent = 0x8088,
        }
        /// <summary>
        /// Four entries pass a descriptive sentence as the fifth LocalizedString argument. The
        /// 0_20_mA entry at position 3 passes only four arguments, so it is the only entry here
        /// without that text.
        /// </summary>
        public EnumItemsList GetList()
        {
            return new EnumItemsList(new IEnumListItem[]{
                new EnumListItem(0,(uint)CurrentOperatingMode_ENUM16_List.CurrentOperatingMode_4_20_mA_NAMUR, new LocalizedString("DeviceModelResources","4_20_mA_NAMUR","0a45fb34-161a-e843-0447-ef14088aad02","4...20 mA NAMUR","Current range from 4 to 20 mA according to NAMUR specification") ), 
new EnumListItem(1,(uint)CurrentOperatingMode_ENUM16_List.CurrentOperatingMode_4_20_mA_US, new LocalizedString("DeviceModelResources","4_20_mA_US","06453745-1602-fae3-b506-a9d0c769bad4","4...20 mA US","Current range from 4 to 20 mA according to US specification") ), 
new EnumListItem(2,(uint)CurrentOperatingMode_ENUM16_List.CurrentOperatingMode_4_20_mA, new LocalizedString("DeviceModelResources","4_20_mA","17e5c904-b6ac-a7e3-b506-88dc9a65ba10","4...20 mA","Current range from 4 to 20 mA") ), 
new EnumListItem(3,(uint)CurrentOperatingMode_ENUM16_List.CurrentOperatingMode_0_20_mA, new LocalizedString("DeviceModelResources","0_20_mA","17e5c504-b6ac-a7e3-b506-84dc9a65ba10","0...20 mA") ), 
new EnumListItem(4,(uint)CurrentOperatingMode_ENUM16_List.CurrentOperatingMode_FixedCurrent, new LocalizedString("DeviceModelResources","FixedCurrent","3f5e4172-4057-1f2c-4f87-3be2d6a9bae8","Fixed current","Fixed current value (used for HART)") )
            });
        }
    }

    /// <summary>
    /// A four-choice list of date and time display patterns.
    /// </summary>
    public class DateTimeFormat_ENUM16 : IEDDEnumerationListProvider
    {
        /// <summary>
        /// The 24-hour and 12-hour variants of each date order sit on adjacent codes: 0xE1 and 0xE2
        /// for day-first, and 0x10B and 0x10C for month-first.
        /// </summary>
        public enum DateTimeFormat_ENUM16_List : uint
        {
            DateTimeFormat_ddmmyyhhmm24 = 0xE1,
            DateTimeFormat_ddmmyyhhmm12 = 0xE2,
            DateTimeFormat_mmddyyhhmm24 = 0x10B,
            DateTimeFormat_mmddyyhhmm12 = 0x10C,
        }
        /// <summary>
        /// Each label shows the pattern itself: day-first patterns use dots and month-first
        /// patterns use slashes. Positions 0 to 3 follow the ascending code order.
        /// </summary>
        public EnumItemsList GetList()
        {
            return new EnumItemsList(new IEnumListItem[]{
                new EnumListItem(0,(uint)DateTimeFormat_ENUM16_List.DateTimeFormat_ddmmyyhhmm24, new LocalizedString("DeviceModelResources","ddmmyyhhmm24","455c6638-3cbf-84aa-dff7-c3dbd2c6be16","dd.mm.yy hh:mm") ), 
new EnumListItem(1,(uint)DateTimeFormat_ENUM16_List.DateTimeFormat_ddmmyyhhmm12, new LocalizedString("DeviceModelResources","ddmmyyhhmm12","455c6637-3abf-83a8-dff7-c3dbd2c6be16","dd.mm.yy hh:mm am/pm") ), 
new EnumListItem(2,(uint)DateTimeFormat_ENUM16_List.DateTimeFormat_mmddyyhhmm24, new LocalizedString("DeviceModelResources","mmddyyhhmm24","455c6638-3cbf-84aa-df01-ccd2d2cfb50d","mm/dd/yy hh:mm") ), 
new EnumListItem(3,(uint)DateTimeFormat_ENUM16_List.DateTimeFormat_mmddyyhhmm12, new LocalizedString("DeviceModelResources","mmddyyhhmm12","455c6637-3abf-83a8-df01-ccd2d2cfb50d","mm/dd/yy hh:mm am/pm") )
            });
        }
    }
}
