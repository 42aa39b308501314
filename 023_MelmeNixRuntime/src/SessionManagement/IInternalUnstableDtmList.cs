/*
 * Extends the unstable DTM list with adding a ranking, checking whether a type is unstable, and
 * loading from XML nodes.
 */
using System.Xml;
using MelmeNix.Runtime.Callbacks;

namespace MelmeNix.Runtime.SessionManagement
{
    interface IInternalUnstableDtmList : IUnstableDTMList, System.IDisposable
    {
        void Add(TypeInfoProvider info, IDtmRanking ranking);
        bool IsUnstable(TypeInfoProvider info);
        void Load(XmlNodeList list);
    }
}
