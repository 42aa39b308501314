/*
 * Supplies the three flow measuring modes Forward flow, Forward/Reverse flow and Reverse flow
 * compensation as a localized choice list. GetList builds a new EnumItemsList on each call. Each
 * item joins a list position, the uint value of one nested-enum member and a LocalizedString whose
 * description is "-". The class keeps no state.
 */
using CoDIA.Extension.DataTypes;
using CoDIA.Extension.Frameworks.EDDDataObjects.Attributes;
using CoDIA.Extension.EDDDataTypes.List;
using CoDIA.Extension.EDDDataTypes.ListItem;

namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B
{

    public class FFMeasuringMode_ENUM16
        : IEDDEnumerationListProvider
    {
        public EnumItemsList GetList()
        {
            EnumItemsList eDDEnumerationItems
                = new EnumItemsList(
                    new IEnumListItem[] {
                new EnumListItem(0, (uint)FFMeasuringMode_ENUM16_List.FFMeasuringMode_Standard,
                    new global::CoDIA.Infrastructure.Localization.LocalizedString("DeviceModelResources", "ForwardFlow","49e6fb18-0cd4-97da-d219-b0e6c4849de9", "Forward flow", "-", new object[0])),
                new EnumListItem(1, (uint)FFMeasuringMode_ENUM16_List.FFMeasuringMode_Symmetry,
                    new global::CoDIA.Infrastructure.Localization.LocalizedString("DeviceModelResources", "ForwardReverseFlow","365a827d-6741-0752-d219-b0e6c4909bfc", "Forward/Reverse flow", "-", new object[0])),
                new EnumListItem(2, (uint)FFMeasuringMode_ENUM16_List.FFMeasuringMode_PulsatingFlow,
                    new global::CoDIA.Infrastructure.Localization.LocalizedString("DeviceModelResources", "ReverseFlowCompensation","b9b7557b-8554-da47-3d89-143539130c61", "Reverse flow compensation", "-", new object[0]))
                    }
            );

            return eDDEnumerationItems;
        }

        /// <summary>
        /// The member names do not match the labels they are shown with. Standard is labelled
        /// Forward flow, Symmetry is labelled Forward/Reverse flow, and PulsatingFlow is labelled
        /// Reverse flow compensation. Go by the label key when matching to the resources.
        /// PulsatingFlow's 33036 is also the value of FluctuationLevel_ReverseFlowCompensation.
        /// </summary>
        public enum FFMeasuringMode_ENUM16_List
            : uint
        {
                    FFMeasuringMode_Standard = 33106,
                    FFMeasuringMode_Symmetry = 33309,
                    FFMeasuringMode_PulsatingFlow = 33036
        }
    }
}
