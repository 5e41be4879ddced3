/*
 * Declares the managed view of a COM interface, so that .NET code can call an object whose methods
 * are implemented outside the runtime. Each member maps to a dispatch ID. Each call crosses the
 * COM boundary, with strings marshaled as BSTRs, object parameters as VARIANTs and typed
 * parameters as interface pointers. A failing HRESULT surfaces as a thrown exception rather than a
 * return value. The same interface types recur across members: GetObjectType, GetDBTreeRun and
 * GetBaseObj return the types Init accepts. GetKeyVal returns the KeyValue type that SetKeyValue
 * and NotifyObjKeyModified take, and GetAttrDef returns the AttribDef type that AddAttribDef
 * takes.
 */
namespace DalriLio;

/// <summary>
/// ComImport together with the Guid makes the runtime use that GUID as the interface ID when a COM
/// object is cast to this type. If the GUID is changed, the cast fails with InvalidCastException
/// because QueryInterface no longer finds the interface.
/// </summary>
[System.Runtime.InteropServices.ComImport]
[System.Runtime.InteropServices.Guid("7C32CA5B-BE4A-4459-85D9-05DE1DEF1FD3")]
[System.Runtime.InteropServices.TypeLibType(4304)]
[System.Reflection.DefaultMember("Item")]
public interface _DBObject
{
    /// <summary>
    /// The flag travels in both directions, so the COM side may overwrite the caller's variable. C#
    /// also accepts a plain literal here because it creates a temporary for COM ref parameters, and
    /// in that case any value written back is discarded.
    /// </summary>
    [System.Runtime.InteropServices.DispId(1610809345)]
    [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    void SetOriginalCheck([System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out] ref bool fCheckOriginal);
    
    /// <summary>
    /// The COM result arrives as a 32-bit int, and a failure is raised as an exception, so a
    /// returned count is never an error sentinel.
    /// </summary>
    [System.Runtime.InteropServices.DispId(1610809346)]
    [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    int Count();
    
    /// <summary>
    /// vKey is marshaled as a VARIANT, so the managed type of the boxed key decides the variant
    /// type the COM object receives. For example, a boxed int arrives as a 32-bit integer variant
    /// and a string arrives as a BSTR variant. The result is an AttribVal interface pointer, which
    /// is null if the COM side returns no object.
    /// </summary>
    [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
    [System.Runtime.InteropServices.DispId(0)]
    [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    AttribVal Item([System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Struct), System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out] 
                   ref object vKey);
    
    /// <summary>
    /// Takes no arguments and returns nothing, so the only observable failure is an exception
    /// raised from the HRESULT.
    /// </summary>
    [System.Runtime.InteropServices.DispId(1610809349)]
    [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    void NotifyObjDeleted();
    
    /// <summary>
    /// Both KeyValue references are In/Out interface pointers, so after the call either of the
    /// caller's variables may refer to a different object than the one passed. KeyValue is the same
    /// type that GetKeyVal returns.
    /// </summary>
    [System.Runtime.InteropServices.DispId(1610809350)]
    [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    void NotifyObjKeyModified([System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface), 
                               System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out] 
                              ref KeyValue PrevKeyValue, 
                              [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface), 
                               System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out] 
                              ref KeyValue NewKeyValue);
    
    /// <summary>
    /// Same shape as NotifyObjDeleted: no arguments, no result, with failures reported only as
    /// exceptions.
    /// </summary>
    [System.Runtime.InteropServices.DispId(1610809351)]
    [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    void NotifyObjAttrsModified();
    
    /// <summary>
    /// The bool result is converted from the COM boolean returned by the dispatch call, so it is a
    /// plain true or false on the managed side.
    /// </summary>
    [System.Runtime.InteropServices.DispId(1610809352)]
    [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    bool LockObj();
    
    /// <summary>
    /// Declared with no result, unlike LockObj, so nothing on the managed side reports whether it
    /// had any effect beyond the absence of an exception.
    /// </summary>
    [System.Runtime.InteropServices.DispId(1610809353)]
    [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    void UnlockObj();
    
    /// <summary>
    /// Returns the same TSLDBTreeDef.ObjType interface type that Init takes as its ObjectType
    /// argument.
    /// </summary>
    [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
    [System.Runtime.InteropServices.DispId(1610809354)]
    [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    TSLDBTreeDef.ObjType GetObjectType();
    
    /// <summary>
    /// A plain boolean query with no arguments. The rule it applies lives in the COM
    /// implementation.
    /// </summary>
    [System.Runtime.InteropServices.DispId(1610809355)]
    [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    bool IsDerived();
    
    /// <summary>
    /// Returns a DBObject interface pointer of the same type that Init accepts as dboBase and that
    /// Clone returns. The pointer is null when the COM side supplies none.
    /// </summary>
    [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
    [System.Runtime.InteropServices.DispId(1610809356)]
    [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    DBObject GetBaseObj();
    
    /// <summary>
    /// The attribute name goes in as a BSTR and fBaseToo as a boolean, and both are In/Out, so
    /// either may be changed on return. The result is an AttribVal pointer, the same type Item
    /// returns.
    /// </summary>
    [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
    [System.Runtime.InteropServices.DispId(1610809357)]
    [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    AttribVal GetAttrVal([System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr), 
                          System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out] 
                         ref string sAttrName, 
                         [System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out] 
                         ref bool fBaseToo);
    
    /// <summary>
    /// Takes the same two arguments as GetAttrVal but returns a TSLDBTreeDef.AttribDef. That is the
    /// type AddAttribDef, AddAttribDefOnTheProperLevel and InitAttribVal accept.
    /// </summary>
    [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
    [System.Runtime.InteropServices.DispId(1610809358)]
    [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    TSLDBTreeDef.AttribDef GetAttrDef([System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr), 
                                       System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out] 
                                      ref string sAttrName, 
                                      [System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out] 
                                      ref bool fBaseToo);
    
    /// <summary>
    /// Takes only the name, with no fBaseToo flag, unlike GetAttrVal and GetAttrDef. The name is
    /// still passed by reference and may be rewritten.
    /// </summary>
    [System.Runtime.InteropServices.DispId(1610809359)]
    [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    bool IsAttribHere([System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr), 
                       System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out] 
                      ref string sAttrName);
    
    /// <summary>
    /// Same single BSTR-by-reference shape as IsAttribHere. Only the boolean answer comes back as a
    /// result.
    /// </summary>
    [System.Runtime.InteropServices.DispId(1610809360)]
    [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    bool IsAttribOnForm([System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr), 
                         System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out] 
                        ref string sAttrName);
    
    /// <summary>
    /// No arguments and no result. IsValid is the matching query that reports a boolean state for
    /// the object.
    /// </summary>
    [System.Runtime.InteropServices.DispId(1610809361)]
    [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    void Invalidate();
    
    [System.Runtime.InteropServices.DispId(1610809362)]
    [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    bool IsValid();
    
    /// <summary>
    /// All four arguments are In/Out, so tr, ObjectType and dboBase are interface pointers the
    /// callee may replace, and fForForm may be rewritten. Passing literals through C# temporaries
    /// discards those write-backs.
    /// </summary>
    [System.Runtime.InteropServices.DispId(1610809363)]
    [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    void Init([System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface), 
               System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out] 
              ref DBTreeRun tr, 
              [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface), 
               System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out] 
              ref TSLDBTreeDef.ObjType ObjectType, 
              [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface), 
               System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out] 
              ref DBObject dboBase, 
              [System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out] 
              ref bool fForForm);
    
    /// <summary>
    /// Returns the same DBTreeRun interface type that Init takes as tr.
    /// </summary>
    [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
    [System.Runtime.InteropServices.DispId(1610809364)]
    [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    DBTreeRun GetDBTreeRun();
    
    /// <summary>
    /// Both arguments are optional. From C#, obj.GetKeyVal() leaves kd unsupplied and passes
    /// fCurrent as true, taken from DefaultParameterValue. Passing false explicitly is the only way
    /// to clear that flag.
    /// </summary>
    [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
    [System.Runtime.InteropServices.DispId(1610809365)]
    [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    KeyValue GetKeyVal([System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface), 
                        System.Runtime.InteropServices.Optional, System.Runtime.CompilerServices.IDispatchConstant, 
                        System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out] 
                        ref TSLDBTreeDef.KeyDef kd, 
                        [System.Runtime.InteropServices.DefaultParameterValue(true), 
                         System.Runtime.InteropServices.Optional, 
                         System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out] 
                       ref bool fCurrent);
    
    /// <summary>
    /// rs is marshaled as an IDispatch pointer, so the argument must be a COM automation object.
    /// sAlias is optional, with its default taken from DefaultParameterValue when the caller omits
    /// it.
    /// </summary>
    [System.Runtime.InteropServices.DispId(1610809366)]
    [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    void LoadFromRS([System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.IDispatch), 
                     System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out] 
                    ref object rs, 
                    [System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out] 
                    ref bool fAllAttrs, 
                    [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr), 
                     System.Runtime.InteropServices.DefaultParameterValue(""), 
                     System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out, 
                     System.Runtime.InteropServices.Optional] 
                    ref string sAlias);
    
    /// <summary>
    /// No arguments. The object decides from its own state what to read, and any failure arrives as
    /// an exception.
    /// </summary>
    [System.Runtime.InteropServices.DispId(1610809367)]
    [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    void Load();
    
    /// <summary>
    /// Takes the same TSLDBTreeDef.KeyDef type that GetKeyVal accepts, passed by reference as an
    /// interface pointer.
    /// </summary>
    [System.Runtime.InteropServices.DispId(1610809368)]
    [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    bool IsAnyOfAttribsEmpty([System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface), 
                              System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out] 
                             ref TSLDBTreeDef.KeyDef kd);
    
    /// <summary>
    /// The TSLDBA.SQLQuery pointer is In/Out, so the callee may both use and replace the caller's
    /// query reference. The boolean result comes back separately from that reference.
    /// </summary>
    [System.Runtime.InteropServices.DispId(1610809369)]
    [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    bool AddMissing2Select([System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface), 
                            System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out] 
                           ref TSLDBA.SQLQuery q);
    
    /// <summary>
    /// Like Load, this takes no arguments, so what it fills in depends entirely on the object's
    /// current state.
    /// </summary>
    [System.Runtime.InteropServices.DispId(1610809370)]
    [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    void LoadMissingValues();
    
    /// <summary>
    /// Boolean query with no arguments. IsKeyModified is the separate query that reports on the
    /// key.
    /// </summary>
    [System.Runtime.InteropServices.DispId(1610809371)]
    [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    bool IsModified();
    
    /// <summary>
    /// No arguments and no result. Failures surface only as exceptions.
    /// </summary>
    [System.Runtime.InteropServices.DispId(1610809372)]
    [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    void AfterSave();
    
    /// <summary>
    /// No arguments and no result. Any error raised by the COM side surfaces as an exception rather
    /// than a return value.
    /// </summary>
    [System.Runtime.InteropServices.DispId(1610809373)]
    [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    void RevertChanges();
    
    /// <summary>
    /// Boolean query that reports on the key separately from IsModified.
    /// </summary>
    [System.Runtime.InteropServices.DispId(1610809374)]
    [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    bool IsKeyModified();
    
    /// <summary>
    /// Both DeleteRaw and Delete report through a boolean result. An HRESULT failure is thrown
    /// instead of producing false.
    /// </summary>
    [System.Runtime.InteropServices.DispId(1610809375)]
    [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    bool DeleteRaw();
    
    /// <summary>
    /// Same boolean-result shape as DeleteRaw, taking no arguments.
    /// </summary>
    [System.Runtime.InteropServices.DispId(1610809376)]
    [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    bool Delete();
    
    /// <summary>
    /// Returns a boolean, whereas Save and SaveWithCheck return a 32-bit integer.
    /// </summary>
    [System.Runtime.InteropServices.DispId(1610809377)]
    [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    bool SaveExistingObject();
    
    /// <summary>
    /// fPreserveKey defaults to false, so SaveNewObject() passes false. Passing a variable with ref
    /// lets the caller see any value written back.
    /// </summary>
    [System.Runtime.InteropServices.DispId(1610809378)]
    [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    bool SaveNewObject([System.Runtime.InteropServices.DefaultParameterValue(false), 
                        System.Runtime.InteropServices.Optional, 
                        System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out] 
                       ref bool fPreserveKey);
    
    /// <summary>
    /// fPrimaryKeyCollision is an optional VARIANT with no default. When it is omitted, C# supplies
    /// System.Reflection.Missing.Value, which reaches COM as an omitted-parameter error variant. To
    /// read a value written back, pass an object variable with ref.
    /// </summary>
    [System.Runtime.InteropServices.DispId(1610809379)]
    [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    bool SaveNewObjectEx([System.Runtime.InteropServices.DefaultParameterValue(false), 
                          System.Runtime.InteropServices.Optional, 
                          System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out] 
                         ref bool fPreserveKey, 
                         [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Struct), 
                          System.Runtime.InteropServices.Optional, 
                          System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out] 
                        ref object fPrimaryKeyCollision);
    
    /// <summary>
    /// The int result is a 32-bit COM integer, so callers cannot treat it as a simple success flag
    /// without knowing the codes the COM object returns.
    /// </summary>
    [System.Runtime.InteropServices.DispId(1610809380)]
    [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    int Save();
    
    /// <summary>
    /// Takes no arguments and returns a 32-bit integer, the same result shape as Save.
    /// </summary>
    [System.Runtime.InteropServices.DispId(1610809382)]
    [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    int SaveWithCheck();
    
    /// <summary>
    /// colFields has the same VBA.Collection type that GetFieldDescs returns, and DB has the same
    /// TSLDBA._DBA type GetFieldDescs takes. Both are In/Out, so either reference may be replaced.
    /// </summary>
    [System.Runtime.InteropServices.DispId(1610809383)]
    [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    int SaveAfterDBChangesNotification([System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface), 
                                        System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out] 
                                       ref VBA.Collection colFields, 
                                       [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface), 
                                        System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out] 
                                       ref TSLDBA._DBA DB);
    
    /// <summary>
    /// fModifiedByOthers is In/Out, so the callee can report a second boolean through the caller's
    /// variable alongside the returned collection. Passing a literal discards that report.
    /// </summary>
    [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
    [System.Runtime.InteropServices.DispId(1610809385)]
    [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    VBA.Collection GetFieldDescs([System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface), 
                                  System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out] 
                                 ref TSLDBA._DBA DB, 
                                 [System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out] 
                                 ref bool fModifiedByOthers);
    
    /// <summary>
    /// Same parameter shape as SaveNewObjectEx: fPreserveKey defaults to false, and
    /// fPrimaryKeyCollision is an optional VARIANT that is only readable afterwards if it is passed
    /// by ref.
    /// </summary>
    [System.Runtime.InteropServices.DispId(1610809386)]
    [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    bool AddNewEx([System.Runtime.InteropServices.DefaultParameterValue(false), 
                   System.Runtime.InteropServices.Optional, 
                   System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out] 
                  ref bool fPreserveKey, 
                  [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Struct), 
                   System.Runtime.InteropServices.Optional, 
                   System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out] 
                  ref object fPrimaryKeyCollision);
    
    /// <summary>
    /// Same parameter as SaveNewObject, but it returns nothing, so a failure can only appear as an
    /// exception.
    /// </summary>
    [System.Runtime.InteropServices.DispId(1610809387)]
    [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    void AddNew([System.Runtime.InteropServices.DefaultParameterValue(false), 
                 System.Runtime.InteropServices.Optional, 
                 System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out] 
                ref bool fPreserveKey);
    
    /// <summary>
    /// Takes a single AttribDef pointer, the same type GetAttrDef returns.
    /// </summary>
    [System.Runtime.InteropServices.DispId(1610809390)]
    [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    void AddAttribDef([System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface), 
                       System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out] 
                      ref TSLDBTreeDef.AttribDef ad);
    
    /// <summary>
    /// A VBA.Collection holds variants, so nothing on the managed side checks that its items are
    /// AttribDef objects. Any mismatch is detected, if at all, by the COM implementation.
    /// </summary>
    [System.Runtime.InteropServices.DispId(1610809391)]
    [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    void AddAttribDefsCollection([System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface), 
                                  System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out] 
                                 ref VBA.Collection colAttribDefs);
    
    /// <summary>
    /// Neither this nor AddAttribDefsFromFormDef takes arguments, so the definitions they add come
    /// from state already held by the object.
    /// </summary>
    [System.Runtime.InteropServices.DispId(1610809392)]
    [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    void AddAttribDefsFromObjType();
    
    /// <summary>
    /// Takes no arguments and returns nothing, like AddAttribDefsFromObjType.
    /// </summary>
    [System.Runtime.InteropServices.DispId(1610809393)]
    [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    void AddAttribDefsFromFormDef();
    
    /// <summary>
    /// Takes the same AttribDef interface type as AddAttribDef, passed by reference.
    /// </summary>
    [System.Runtime.InteropServices.DispId(1610809394)]
    [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    void AddAttribDefOnTheProperLevel([System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface), 
                                       System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out] 
                                      ref TSLDBTreeDef.AttribDef ad);
    
    /// <summary>
    /// Takes the name as a BSTR by reference and returns a boolean.
    /// </summary>
    [System.Runtime.InteropServices.DispId(1610809395)]
    [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    bool IsAttribEmpty([System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr), 
                        System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out] 
                       ref string sAttrName);
    
    /// <summary>
    /// The VARIANT result is converted by the interop layer. For example, a 32-bit integer variant
    /// arrives as a boxed int, a BSTR as a string, VT_NULL as DBNull.Value and VT_EMPTY as null.
    /// Callers should therefore test for DBNull as well as null.
    /// </summary>
    [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Struct)]
    [System.Runtime.InteropServices.DispId(1610809396)]
    [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    object GetAttribOrigVal([System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr), 
                             System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out] 
                            ref string sAttrName);
    
    /// <summary>
    /// Converted the same way as GetAttribOrigVal, so comparing the two results needs object
    /// equality on the boxed values, not reference equality.
    /// </summary>
    [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Struct)]
    [System.Runtime.InteropServices.DispId(1610809397)]
    [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    object GetAttribCurrVal([System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr), 
                             System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out] 
                            ref string sAttrName);
    
    /// <summary>
    /// The value comes before the name, the opposite of the getters. Because vVal is object and C#
    /// creates temporaries for COM ref arguments, a call with two strings in swapped order still
    /// compiles.
    /// </summary>
    [System.Runtime.InteropServices.DispId(1610809398)]
    [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    void SetAttribCurrVal([System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Struct), 
                           System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out] 
                          ref object vVal, 
                          [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr), 
                           System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out] 
                          ref string sAttrName);
    
    /// <summary>
    /// Uses the same value-then-name order as SetAttribCurrVal. The AttribDef argument is optional
    /// and is marked as a dispatch constant, so a caller may leave it out.
    /// </summary>
    [System.Runtime.InteropServices.DispId(1610809399)]
    [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    void InitAttribVal([System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Struct), 
                        System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out] 
                       ref object vVal, 
                       [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr), 
                        System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out] 
                       ref string sAttrName, 
                       [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface), 
                        System.Runtime.InteropServices.Optional, System.Runtime.CompilerServices.IDispatchConstant, 
                        System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out] 
                       ref TSLDBTreeDef.AttribDef ad);
    
    /// <summary>
    /// fModify defaults to false, so SetKeyValue(kv) passes false. kv is In/Out and may be replaced
    /// on return.
    /// </summary>
    [System.Runtime.InteropServices.DispId(1610809400)]
    [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    void SetKeyValue([System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface), 
                      System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out] 
                     ref KeyValue kv, 
                     [System.Runtime.InteropServices.DefaultParameterValue(false), 
                      System.Runtime.InteropServices.Optional, 
                      System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out] 
                     ref bool fModify);
    
    /// <summary>
    /// Returns a DBObject pointer, the same type as GetBaseObj and Init's dboBase.
    /// </summary>
    [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
    [System.Runtime.InteropServices.DispId(1610809401)]
    [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    DBObject Clone();
    
    /// <summary>
    /// All three arguments are In/Out, including the MSXML element, so the caller's element
    /// reference may be replaced. Compare AddAttrToSaxNode, which passes the handler and the flag
    /// by value.
    /// </summary>
    [System.Runtime.InteropServices.DispId(1610809402)]
    [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    void AddAttrToXMLNode([System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface), 
                           System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out] 
                          ref MSXML2.IXMLDOMElement xmlObjNode, 
                          [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr), 
                           System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out] 
                          ref string sAttrName, 
                          [System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out] 
                          ref bool fExportNulls);
    
    /// <summary>
    /// Takes only the target element, by reference.
    /// </summary>
    [System.Runtime.InteropServices.DispId(1610809403)]
    [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    void AddAttrsToXMLNode([System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface), 
                            System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out] 
                           ref MSXML2.IXMLDOMElement xmlObjNode);
    
    /// <summary>
    /// lOptionsMask is a 32-bit integer passed by reference, and vExtra is an optional VARIANT. The
    /// returned IXMLDOMElement is an interface pointer that may be null if the COM side returns
    /// none.
    /// </summary>
    [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
    [System.Runtime.InteropServices.DispId(1610809404)]
    [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    MSXML2.IXMLDOMElement ExportToXML([System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface), 
                                       System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out] 
                                      ref MSXML2.IXMLDOMElement xmlParent, 
                                      [System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out] 
                                      ref int lOptionsMask, 
                                      [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Struct), 
                                       System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out, 
                                       System.Runtime.InteropServices.Optional] 
                                      ref object vExtra);
    
    /// <summary>
    /// Returns a VARIANT converted like GetAttribCurrVal, so the result may be null, DBNull.Value
    /// or a boxed value.
    /// </summary>
    [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Struct)]
    [System.Runtime.InteropServices.DispId(1610809405)]
    [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    object GetSecurityClassIDNoLoad();
    
    /// <summary>
    /// Same VARIANT result conversion as GetSecurityClassIDNoLoad.
    /// </summary>
    [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Struct)]
    [System.Runtime.InteropServices.DispId(1610809407)]
    [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    object GetSecurityClassID();
    
    /// <summary>
    /// Both the user name and the requested-rights integer are In/Out, so the callee may rewrite
    /// either variable before the boolean answer returns.
    /// </summary>
    [System.Runtime.InteropServices.DispId(1610809409)]
    [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    bool CheckRights([System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr), 
                      System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out] 
                     ref string sUserName, 
                     [System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out] 
                     ref int RequestedRights);
    
    /// <summary>
    /// Only the user name is passed, as a BSTR by reference, and a boolean comes back.
    /// </summary>
    [System.Runtime.InteropServices.DispId(1610809410)]
    [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    bool IsVisible4User([System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr), 
                         System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out] 
                        ref string sUserName);
    
    /// <summary>
    /// Unlike most members, both parameters are [In] and passed by value, so nothing is copied back
    /// to the caller. tdStart is optional and marked as a dispatch constant.
    /// </summary>
    [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
    [System.Runtime.InteropServices.DispId(1610809411)]
    [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    HObject WhereVisible4User([System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr), 
                               System.Runtime.InteropServices.In] 
                             string sUserName, 
                             [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface), 
                              System.Runtime.CompilerServices.IDispatchConstant, 
                              System.Runtime.InteropServices.Optional, 
                              System.Runtime.InteropServices.In] 
                             TSLDBTreeDef.TreeDef tdStart);
    
    /// <summary>
    /// The class ID goes in as an In/Out VARIANT, matching the object results of GetSecurityClassID
    /// and GetSecurityClassIDNoLoad.
    /// </summary>
    [System.Runtime.InteropServices.DispId(1610809413)]
    [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    void SetSecurityClassID([System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Struct), 
                             System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out] 
                            ref object vSecurityClassID);
    
    /// <summary>
    /// Only sAttrName is passed by reference. The SAX handler and fExportNulls go in by value, so,
    /// unlike AddAttrToXMLNode, the caller's handler reference and flag cannot be changed.
    /// </summary>
    [System.Runtime.InteropServices.DispId(1610809424)]
    [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    void AddAttrToSaxNode([System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface), 
                           System.Runtime.InteropServices.In] MSXML2.IVBSAXContentHandler cnth, 
                          [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr), 
                           System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out] 
                          ref string sAttrName, 
                          [System.Runtime.InteropServices.In] bool fExportNulls);
    
    /// <summary>
    /// Mirrors ExportToXML, but the handler and the options mask are passed by value and nothing is
    /// returned. Only the optional vExtra VARIANT can carry a value back.
    /// </summary>
    [System.Runtime.InteropServices.DispId(1610809425)]
    [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    void ExportToSax([System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface), 
                      System.Runtime.InteropServices.In] MSXML2.IVBSAXContentHandler cnth, 
                     [System.Runtime.InteropServices.In] int lOptionsMask, 
                     [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Struct), 
                      System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out, 
                      System.Runtime.InteropServices.Optional] 
                     ref object vExtra);
}
