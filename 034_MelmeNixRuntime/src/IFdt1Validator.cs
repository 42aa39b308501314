/*
 * Validates XML strings against added schema files, yielding either a reader or a parsed document
 * with its namespace manager.
 */
using System.Xml;

namespace MelmeNix.Runtime
{
    public interface IFdt1Validator
    {
        bool AddSchema(string fullFileName);

        XmlTextReader ValidateXmlDataReader(string xmlData);

        XmlDocument ValidateXmlDataDocument(string xmlData, out XmlNamespaceManager namespaceManager);
    }
}
