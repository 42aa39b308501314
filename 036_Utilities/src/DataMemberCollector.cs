using System;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;
using System.Runtime.Serialization;

/// <summary>
/// Obtains all DataMembers of any type
/// </summary>
internal sealed class DataMemberCollector
{
    #region Internal fields and properties

    // the list of all DataMembers
    private readonly MemberAccessor[] dataMemberAccessors;

    // the type of which we analyzed DataMembers
    private readonly Type type;

    #endregion Internal fields and properties

    #region Internal methods

    /// <summary>
    /// Initializes a new instance of the <see cref="DataMemberCollector"/> class
    /// </summary>
    /// <param name="memberType">The type of compound DataMember to analyze.</param>
    /// <param name="includeFieldMembers">If true, includes fields. Otherwise, only properties.</param>
    public DataMemberCollector(Type memberType, bool includeFieldMembers)
    {
        this.type = memberType;
        this.dataMemberAccessors = GetDataMembers(GetTargetType(), includeFieldMembers);
    }

    /// <summary>
    /// Gets the type of compound DataMember analyzed by current analyzer.
    /// </summary>
    /// <returns>The type of compound DataMember analyzed by this instance.</returns>
    public Type GetTargetType()
    {
        return this.type;
    }

    /// <summary>
    /// Gets the <see cref="MemberAccessor"/> objects for each analyzed DataMember.
    /// </summary>
    public IReadOnlyCollection<MemberAccessor> GetMembers()
    {
        return this.dataMemberAccessors;
    }

    #endregion Internal methods

    #region Private methods

    /// <summary>
    /// Retrieves the DataMembers of the specified type
    /// </summary>
    /// <param name="memberType">The type to be analyzed</param>
    /// <param name="includeFields">If true, also targets the fields of the type</param>
    /// <returns></returns>
    private static MemberAccessor[] GetDataMembers(Type memberType, bool includeFields)
    {
        List<MemberAccessor> dataMembers = new List<MemberAccessor>();
        GetPropertyDataMembers(memberType, dataMembers);
        if (includeFields)
        {
            GetFieldDataMembers(memberType, dataMembers);
        }
        return dataMembers.ToArray();
    }

    #endregion Private methods

    #region Property handling

    /// <summary>
    /// Retrieves the property data members. THIS METHOD DOESN'T HANDLE ANY NON-PROPERTY DataMEMBER.
    /// </summary>
    private static void GetPropertyDataMembers(Type memberType, List<MemberAccessor> dataMembers)
    {
        PropertyInfo[] properties = memberType.GetProperties(
            BindingFlags.Public |
            BindingFlags.NonPublic |
            BindingFlags.Instance);
        foreach (PropertyInfo property in properties)
        {
            object[] attributes = property.GetCustomAttributes(typeof(DataMemberAttribute), inherit: true);
            if (attributes.Length == 0)
            {
                continue;
            }

            // Prefer the public getter, then fall back to a non-public one so private or protected
            // getters on data members are still walked.
            MethodInfo getter = property.GetGetMethod();
            if (getter == null)
            {
                getter = property.GetGetMethod(nonPublic: true);
            }

            // Write-only, static or indexed properties cannot be read with a plain instance call,
            // so they are skipped.
            if (getter == null || getter.IsStatic || getter.GetParameters().Length > 0)
            {
                continue;
            }

            Type propertyType = property.PropertyType;
            // Value types, enums and string-like collections cannot hold a data-contract subtype,
            // so they are left out of the member list.
            if (KnownTypesAnalyzer.IsLeafType(propertyType))
            {
                continue;
            }
            // The lambda captures this iteration's getter; since C# 5 each foreach iteration has
            // its own variable, so accessors do not share one.
            dataMembers.Add(new MemberAccessor(propertyType, (inst) => getter.Invoke(inst, null)));
        }
    }

    #endregion Property handling

    #region Field handling

    /// <summary>
    /// Retrieves the field data members. THIS METHOD doesn't handle ANY NON-FIELD DataMEMBER.
    /// </summary>
    private static void GetFieldDataMembers(Type memberType, List<MemberAccessor> dataMembers)
    {
        FieldInfo[] fields = memberType.GetFields(
            BindingFlags.Public |
            BindingFlags.NonPublic |
            BindingFlags.Instance);
        foreach (FieldInfo field in fields)
        {
            object[] attributes = field.GetCustomAttributes(typeof(DataMemberAttribute), inherit: true);
            // Static fields are not per-instance data and are skipped even when marked.
            if (attributes.Length == 0 || field.IsStatic)
            {
                continue;
            }

            Type fieldType = field.FieldType;
            // Leaf-typed fields are dropped here so the walker never recurses into them.
            if (KnownTypesAnalyzer.IsLeafType(fieldType))
            {
                continue;
            }
            dataMembers.Add(new MemberAccessor(fieldType, (inst) => field.GetValue(inst)));
        }
    }

    #endregion Field handling
}
