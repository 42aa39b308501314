namespace MelmeNix.Runtime
{
   /// <summary>
   /// Event arguments for catalog.
   /// </summary>
   public class FoundDtmCreatedEventArgs : FoundDtmEventArgs
   {
       /// <summary>
       /// Constructs event arguments.
       /// </summary>
       /// <param name="dtmUri">Dtm path in catalog.</param>
       /// <param name="displyedName">Message displayed to application user.</param>
       public FoundDtmCreatedEventArgs(string dtmUri, string displyedName)
           :base(dtmUri)
       {
           // Keeps the given name as it is, including null; the DTM path is stored by the base
           // class.
           this.DisplayedName = displyedName;
       }

      /// <summary>
      /// Retrieves a message displayed to application user.
      /// </summary>
      public readonly string DisplayedName;
   }
}
