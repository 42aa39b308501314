/*
 * Builds an XML-backed session information holder for a location and, when a project is given,
 * replaces its location with the project's ID.
 */
using MelmeNix.Common;
using MelmeNix.Interfaces;

namespace MelmeNix.Runtime.SessionManagement {
  internal static class SessionInformationHolderFactory {
    public static ISessionInformationHolder CreateHolder(string location, IFrameProject project) {
      ISessionInformationHolder holder = new XmlSessionInformationHolder(location);
      if(project != null) {
        holder.Location = project.ProjectID;
      }
      return holder;
    }
  }
}
