/// <summary>
/// Yes, no or dynamic choice; NotSet comes last, so the default value is Yes.
/// </summary>
public enum enumYesNoDynamic
{
    Yes,
    No,
    Dynamic,
    NotSet
}
