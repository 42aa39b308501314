using System;
using System.Globalization;
using System.Linq;
using System.Text;
using Fdt2 = Fdt.UserInfo;

namespace MelmeNix.Runtime
{
   /// <summary>
   /// Marked serializable, so renaming or retyping its auto-properties changes the serialized form.
   /// </summary>
   [Serializable] 
   public class UserInformation
   {
      #region constructors

      /// <summary>
      /// Creates new UserInformation object.
      /// </summary>
      public UserInformation() 
      {
         // When no FDT user is supplied, the current Windows account is described with the
         // administrator role and no operation phase.
         OperationPhase = OperationPhaseEnum.notSupported;
         UserRole = UserRoleEnum.administrator;
         Culture = System.Threading.Thread.CurrentThread.CurrentUICulture;
         // The environment calls can throw, and when they do both fields fall back to a fixed
         // placeholder so construction itself never fails because of them.
         try
         {
            UserName = Environment.UserName;
            StringBuilder mInfoBuilder = new StringBuilder();
            string UserDomainName = Environment.UserDomainName;
            if (!string.IsNullOrEmpty(UserDomainName))
            {
               // The domain prefix is added only when a domain name exists, so the result is
               // either "DOMAIN\MACHINE" or just "MACHINE".
               mInfoBuilder.Append(UserDomainName).Append(@"\");
            }    
            MachineInfo = mInfoBuilder.Append(Environment.MachineName).ToString();
         }
         catch
         {
            UserName = "Not available";
            MachineInfo = "Not available";
         }
         
      }

      /// <summary>
      /// Stores the values as given, with no null checks, so a null culture makes CultureLCID
      /// throw.
      /// </summary>
      public UserInformation (string userName, string machineInfo, UserRoleEnum userRole, OperationPhaseEnum operationPhase,CultureInfo culture)
      {
         UserName = userName;
         MachineInfo = machineInfo;
         UserRole = userRole;
         OperationPhase = operationPhase;
         Culture = culture;
      }

      /// <summary>
      /// Creates new UserInformation object.
      /// </summary>
      /// <param name="fdt2UserInfo">FDT2 type of UserInformation.</param>
      /// <exception cref="ArgumentNullException">thrown when fdt2UserInfo is null.</exception>
      public UserInformation(Fdt2 fdt2UserInfo)
      {
         if (null == fdt2UserInfo)
         {
            throw new System.ArgumentNullException("fdt2UserInfo");
         }
         OperationPhase = OperationPhaseEnum.notSupported;
         // Mapping the level can throw ArgumentException for levels outside operator, observer and
         // engineer, and this happens before the user name is stored.
         UserRole = ConvertFdt2UserLevelToUserRole(fdt2UserInfo);
         Culture = System.Threading.Thread.CurrentThread.CurrentUICulture;
         // Here the user name comes from the FDT2 user, not from the environment, so only the
         // machine information is protected by the try block below.
         UserName = fdt2UserInfo.Name;
         try 
         {
            StringBuilder mInfoBuilder = new StringBuilder();
            string UserDomainName = Environment.UserDomainName;
            if (!string.IsNullOrEmpty(UserDomainName))
            {
               mInfoBuilder.Append(UserDomainName).Append(@"\");
            }
            MachineInfo = mInfoBuilder.Append(Environment.MachineName).ToString();
         }
         catch
         {
            MachineInfo = "Not available";
         }
      }

      #endregion

      #region public members

      /// <summary>
      /// Assigned user name.
      /// </summary>
      public string UserName { get; set; }

      /// <summary>
      /// Information about user machine.
      /// </summary>
      public string MachineInfo {get; set;}

      /// <summary>
      /// Represents role of the user.
      /// </summary>
      public UserRoleEnum UserRole {get; set;}

      /// <summary>
      /// Represents culture of the user.
      /// </summary>
      public System.Globalization.CultureInfo Culture { get; set; }

      /// <summary>
      /// Represents LCID (locale identifier) culture of the user.
      /// </summary>
      public int CultureLCID 
      {
          get
          {
              return Culture.LCID;
          }
          // The CultureInfo constructor throws for an LCID that does not name a known culture.
          set
          {
              Culture = new CultureInfo(value);
          }
      }
      

      /// <summary>
      /// Represents phase of the operation in performed.
      /// Not all FDT container versions support this information. FDT 1.2 doesn't support "service" phase.
      /// The available values are notSupported, configuration, operation, maintenance.
      /// </summary>
      public OperationPhaseEnum OperationPhase {get; set;}

      /// <summary>
      /// Get Operation Phase, specific for each FDT version. FDT 1.2 doesn't have "service" operation phase.It has to be converted to "notSupported".
      /// </summary>
      /// <param name="fdtVersion">FDT version the operation phase is requested for.</param>
      /// <returns>Operation phase that is valid for the given FDT version.</returns>
      public OperationPhaseEnum GetValidOperationPhase(FDTVersion fdtVersion)
      {
          // Only the FDT 1.2 combination with the service phase is changed; every other version
          // and phase is returned unchanged.
          if (FDTVersion.FdtVersion12 == fdtVersion && OperationPhaseEnum.service == OperationPhase)
          {
              return OperationPhaseEnum.notSupported;
          }
          return OperationPhase;
      }

      #endregion

      #region internal members

      /// <summary>
      /// Any level not listed below is rejected with an exception rather than being given a default
      /// role.
      /// </summary>
      private UserRoleEnum ConvertFdt2UserLevelToUserRole(Fdt2 fdt2UserLevel)
      {
            switch (fdt2UserLevel.Level)
            {
                case Fdt2.UserLevel.operator_:
                    return UserRoleEnum.systemOperator;

                case Fdt2.UserLevel.observer:
                    return UserRoleEnum.systemObserver;

                case Fdt2.UserLevel.engineer:
                    return UserRoleEnum.planningEngineer;

                default:
                    throw new System.ArgumentException("UserLevel", "fdt2UserLevel");
            }
            
      }
      #endregion

   }
}
