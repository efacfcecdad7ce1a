/*
 * Exposes a COM certificate component and a COM LDAP component to managed code. Each component has
 * a dual interface (ICertQuery, ILDAPQuery), a coclass interface sharing its GUID (CertQuery,
 * LDAPQuery), and an importable class whose extern methods the runtime forwards to the COM object,
 * with every string marshalled as a BSTR. The LDAP component also declares an IDispatch event
 * interface with no members. Its event provider finds the matching connection point in Init, and
 * on Dispose or finalization it calls Unadvise for each stored sink cookie before releasing the
 * connection point.
 */
namespace CDOCLib {
	using System;
	using System.Runtime.CompilerServices;
	using System.Runtime.InteropServices;
	/// <summary>
	/// FDual | FDispatchable lets callers reach the members through the vtable or through
	/// IDispatch. Both the declaration order and the DispId values must match the server's type
	/// library.
	/// </summary>
	[TypeLibType(TypeLibTypeFlags.FDual | TypeLibTypeFlags.FDispatchable)]
	[Guid("EE249E0C-CF99-4971-87D7-D8E50561F652")]
	[ComImport]
	public interface ICertQuery {
		/// <summary>
		/// In a ComImport interface, declaration order fixes the vtable slot. Moving a member here,
		/// or in ILDAPQuery, makes calls land on the wrong native method.
		/// </summary>
		[DispId(1)]
		[MethodImpl (MethodImplOptions.InternalCall)]
		int SaveIDCert([MarshalAs(UnmanagedType.BStr)] string save_path);
		[MethodImpl (MethodImplOptions.InternalCall)]
		[DispId(2)]
		[return: MarshalAs(UnmanagedType.BStr)]
		string GetCertCN([MarshalAs(UnmanagedType.BStr)] string cert_path);
		[MethodImpl (MethodImplOptions.InternalCall)]
		[DispId(3)]
		[return: MarshalAs(UnmanagedType.BStr)]
		string ListCertStore([MarshalAs(UnmanagedType.BStr)] string StoreName);
		[DispId(4)]
		[MethodImpl (MethodImplOptions.InternalCall)]
		int AddCertToStore([MarshalAs(UnmanagedType.BStr)] string StoreName, [MarshalAs(UnmanagedType.BStr)] string CertPath);
		[DispId(5)]
		[MethodImpl (MethodImplOptions.InternalCall)]
		int SaveCertFromStore([MarshalAs(UnmanagedType.BStr)] string StoreName, [MarshalAs(UnmanagedType.BStr)] string CertSerial, [MarshalAs(UnmanagedType.BStr)] string SavePath);
		/// <summary>
		/// This method and SaveIDCert take no return marshalling attribute because they return a
		/// plain int, not a BSTR.
		/// </summary>
		[MethodImpl (MethodImplOptions.InternalCall)]
		[DispId(6)]
		int GetCertKeyEncipherment([MarshalAs(UnmanagedType.BStr)] string cert_path);
		[MethodImpl (MethodImplOptions.InternalCall)]
		[DispId(7)]
		[return: MarshalAs(UnmanagedType.BStr)]
		string GetCertIssuer([MarshalAs(UnmanagedType.BStr)] string cert_path);
		[MethodImpl (MethodImplOptions.InternalCall)]
		[DispId(8)]
		[return: MarshalAs(UnmanagedType.BStr)]
		string GetCertNotAfter([MarshalAs(UnmanagedType.BStr)] string cert_path);
		[DispId(9)]
		[MethodImpl (MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.BStr)]
		string GetCertSerial([MarshalAs(UnmanagedType.BStr)] string cert_path);
		[MethodImpl (MethodImplOptions.InternalCall)]
		[DispId(10)]
		int DeleteCertFromStore([MarshalAs(UnmanagedType.BStr)] string StoreName, [MarshalAs(UnmanagedType.BStr)] string CertSerial);
		[DispId(11)]
		[MethodImpl (MethodImplOptions.InternalCall)]
		int CertExpired([MarshalAs(UnmanagedType.BStr)] string cert_path);
		[DispId(12)]
		[MethodImpl (MethodImplOptions.InternalCall)]
		int DecodeAndSave([MarshalAs(UnmanagedType.BStr)] string cert_path, [MarshalAs(UnmanagedType.BStr)] string saveto);
	}
	[TypeLibType(TypeLibTypeFlags.FDual | TypeLibTypeFlags.FDispatchable)]
	[Guid("B40D907D-B2DF-4055-9426-AE1536A97851")]
	[ComImport]
	public interface ILDAPQuery {
		/// <summary>
		/// Connect returns a status int from the COM object, and its meaning is defined by the
		/// server, not by this declaration.
		/// </summary>
		[DispId(1)]
		[MethodImpl (MethodImplOptions.InternalCall)]
		int Connect([MarshalAs(UnmanagedType.BStr)] string ldap_host, int ldap_port, int return_entries);
		[DispId(2)]
		[MethodImpl (MethodImplOptions.InternalCall)]
		void Disconnect();
		[DispId(3)]
		[MethodImpl (MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.BStr)]
		string Search([MarshalAs(UnmanagedType.BStr)] string cn_filter, [MarshalAs(UnmanagedType.BStr)] string search_base);
		[MethodImpl (MethodImplOptions.InternalCall)]
		[DispId(4)]
		int GetCertificate([MarshalAs(UnmanagedType.BStr)] string cn_filter, [MarshalAs(UnmanagedType.BStr)] string search_base, [MarshalAs(UnmanagedType.BStr)] string save_file_to, int entry_no);
		[DispId(5)]
		[MethodImpl (MethodImplOptions.InternalCall)]
		int GetSearchReturnCode();
		/// <summary>
		/// [In] marks both BSTRs as passed to the server only, so no changes are copied back into
		/// the managed strings.
		/// </summary>
		[MethodImpl (MethodImplOptions.InternalCall)]
		[DispId(6)]
		[return: MarshalAs(UnmanagedType.BStr)]
		string downloadHTTPFile([In] [MarshalAs(UnmanagedType.BStr)] string sourceUrl, [In] [MarshalAs(UnmanagedType.BStr)] string targetPath);
	}
	/// <summary>
	/// CoClass lets C# write new CertQuery(), which creates a CertQueryClass instance. The Guid
	/// repeats ICertQuery's so that both names refer to one COM interface identity.
	/// </summary>
	[CoClass(typeof(CertQueryClass))]
	[Guid("EE249E0C-CF99-4971-87D7-D8E50561F652")]
	[ComImport]
	public interface CertQuery : ICertQuery {
	}
	/// <summary>
	/// The interface is dispatch-only and declares no members, so the sink helper has nothing to
	/// implement and the provider exposes no event accessors.
	/// </summary>
	[TypeLibType(TypeLibTypeFlags.FDispatchable)]
	[Guid("43CE6D11-78F0-4AF0-ACDA-4E7C9FF1B8F0")]
	[InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
	[ComImport]
	public interface _ILDAPQueryEvents {
	}
	/// <summary>
	/// ComEventInterface pairs the source interface with _ILDAPQueryEvents_EventProvider, which the
	/// runtime creates for event subscription. ComVisible(false) keeps this managed-only type out
	/// of COM.
	/// </summary>
	[ComEventInterface(typeof(_ILDAPQueryEvents), typeof(_ILDAPQueryEvents_EventProvider))]
	[TypeLibType(TypeLibTypeFlags.FHidden)]
	[ComVisible(false)]
	public interface _ILDAPQueryEvents_Event {
	}
	[CoClass(typeof(LDAPQueryClass))]
	[Guid("B40D907D-B2DF-4055-9426-AE1536A97851")]
	[ComImport]
	public interface LDAPQuery : ILDAPQuery, _ILDAPQueryEvents_Event {
	}
	[TypeLibType(TypeLibTypeFlags.FHidden)]
	[ClassInterface(ClassInterfaceType.None)]
	public sealed class _ILDAPQueryEvents_SinkHelper : _ILDAPQueryEvents {
		/// <summary>
		/// The cookie identifies this sink on the connection point, and Release passes it to
		/// Unadvise. It starts at 0 until a value is stored.
		/// </summary>
		public int m_dwCookie;
		internal _ILDAPQueryEvents_SinkHelper() {
			this.m_dwCookie = 0;
		}
	}
	internal sealed partial class _ILDAPQueryEvents_EventProvider : _ILDAPQueryEvents_Event, IDisposable {
		private System.Runtime.InteropServices.ComTypes.IConnectionPointContainer m_ConnectionPointContainer;
		/// <summary>
		/// This list holds the _ILDAPQueryEvents_SinkHelper objects whose cookies Release
		/// unadvises. It stays null until Init runs.
		/// </summary>
		private System.Collections.ArrayList m_aEventSinkHelpers;
		private System.Runtime.InteropServices.ComTypes.IConnectionPoint m_ConnectionPoint;
		/// <summary>
		/// Init must run before Release can do anything. Until it does, m_ConnectionPoint is null
		/// and Release skips all work.
		/// </summary>
		private void Init() {
			System.Runtime.InteropServices.ComTypes.IConnectionPoint connectionPoint = null;
			// The GUID comes from the Guid attribute on _ILDAPQueryEvents. It is a local variable
			// because FindConnectionPoint takes it by ref.
			Guid eventsInterfaceId = typeof(_ILDAPQueryEvents).GUID;
			this.m_ConnectionPointContainer.FindConnectionPoint(ref eventsInterfaceId, out connectionPoint);
			this.m_ConnectionPoint = connectionPoint;
			this.m_aEventSinkHelpers = new System.Collections.ArrayList();
		}
		/// <summary>
		/// The cast throws InvalidCastException if pContainer does not implement
		/// IConnectionPointContainer. The connection point lookup waits until Init.
		/// </summary>
		public _ILDAPQueryEvents_EventProvider(object pContainer) {
			this.m_ConnectionPointContainer = (System.Runtime.InteropServices.ComTypes.IConnectionPointContainer)pContainer;
		}
		public void Dispose() {
			this.Release();
			// Suppressing finalization keeps the finalizer from running Release a second time
			// after an explicit Dispose.
			GC.SuppressFinalize(this);
		}
		/// <summary>
		/// This is a fallback for when Dispose is never called, so advised sinks are still
		/// unadvised during finalization.
		/// </summary>
		~_ILDAPQueryEvents_EventProvider() {
			this.Release();
		}
		/// <summary>
		/// Exceptions are swallowed so that a failing Unadvise or release cannot escape from
		/// Dispose or from the finalizer thread.
		/// </summary>
		private void Release() {
			try {
				if (this.m_ConnectionPoint != null) {
					// Each helper's cookie is unadvised in list order. With an empty list, only
					// the connection point is released.
					foreach (_ILDAPQueryEvents_SinkHelper sinkHelper in this.m_aEventSinkHelpers) {
						this.m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
					}
					// ReleaseComObject lowers the runtime callable wrapper's reference count,
					// which lets the native connection point go without waiting for garbage
					// collection.
					Marshal.ReleaseComObject(this.m_ConnectionPoint);
				}
			} catch (Exception) {
			}
		}
	}
	/// <summary>
	/// FCanCreate and the class GUID let the runtime create the COM object. ClassInterfaceType.None
	/// means only the listed interfaces are exposed.
	/// </summary>
	[TypeLibType(TypeLibTypeFlags.FCanCreate)]
	[Guid("B013C8BD-67D0-4CE3-A9C0-6A5274F1AE63")]
	[ClassInterface(ClassInterfaceType.None)]
	[ComImport]
	public class CertQueryClass : ICertQuery, CertQuery {
		/// <summary>
		/// Each extern member has no managed body, and the runtime dispatches it to the COM object.
		/// DispIds and order mirror ICertQuery one for one.
		/// </summary>
		[MethodImpl (MethodImplOptions.InternalCall)]
		[DispId(1)]
		public virtual extern int SaveIDCert([MarshalAs(UnmanagedType.BStr)] string save_path);
		[DispId(2)]
		[MethodImpl (MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.BStr)]
		public virtual extern string GetCertCN([MarshalAs(UnmanagedType.BStr)] string cert_path);
		[DispId(3)]
		[MethodImpl (MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.BStr)]
		public virtual extern string ListCertStore([MarshalAs(UnmanagedType.BStr)] string StoreName);
		[DispId(4)]
		[MethodImpl (MethodImplOptions.InternalCall)]
		public virtual extern int AddCertToStore([MarshalAs(UnmanagedType.BStr)] string StoreName, [MarshalAs(UnmanagedType.BStr)] string CertPath);
		[DispId(5)]
		[MethodImpl (MethodImplOptions.InternalCall)]
		public virtual extern int SaveCertFromStore([MarshalAs(UnmanagedType.BStr)] string StoreName, [MarshalAs(UnmanagedType.BStr)] string CertSerial, [MarshalAs(UnmanagedType.BStr)] string SavePath);
		[MethodImpl (MethodImplOptions.InternalCall)]
		[DispId(6)]
		public virtual extern int GetCertKeyEncipherment([MarshalAs(UnmanagedType.BStr)] string cert_path);
		[DispId(7)]
		[MethodImpl (MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.BStr)]
		public virtual extern string GetCertIssuer([MarshalAs(UnmanagedType.BStr)] string cert_path);
		[DispId(8)]
		[MethodImpl (MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.BStr)]
		public virtual extern string GetCertNotAfter([MarshalAs(UnmanagedType.BStr)] string cert_path);
		[DispId(9)]
		[MethodImpl (MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.BStr)]
		public virtual extern string GetCertSerial([MarshalAs(UnmanagedType.BStr)] string cert_path);
		[DispId(10)]
		[MethodImpl (MethodImplOptions.InternalCall)]
		public virtual extern int DeleteCertFromStore([MarshalAs(UnmanagedType.BStr)] string StoreName, [MarshalAs(UnmanagedType.BStr)] string CertSerial);
		[MethodImpl (MethodImplOptions.InternalCall)]
		[DispId(11)]
		public virtual extern int CertExpired([MarshalAs(UnmanagedType.BStr)] string cert_path);
		[DispId(12)]
		[MethodImpl (MethodImplOptions.InternalCall)]
		public virtual extern int DecodeAndSave([MarshalAs(UnmanagedType.BStr)] string cert_path, [MarshalAs(UnmanagedType.BStr)] string saveto);
	}
	/// <summary>
	/// ComSourceInterfaces takes a null-separated list of event interface names ended by a double
	/// null, and here it names only _ILDAPQueryEvents.
	/// </summary>
	[TypeLibType(TypeLibTypeFlags.FCanCreate)]
	[Guid("65905644-7438-49F1-A0E5-46251BAA8393")]
	[ClassInterface(ClassInterfaceType.None)]
	[ComSourceInterfaces("CDOCLib._ILDAPQueryEvents\0\0")]
	[ComImport]
	public class LDAPQueryClass : ILDAPQuery, LDAPQuery, _ILDAPQueryEvents_Event {
		/// <summary>
		/// These members mirror ILDAPQuery in order and DispId, so any change there must be
		/// repeated here.
		/// </summary>
		[DispId(1)]
		[MethodImpl (MethodImplOptions.InternalCall)]
		public virtual extern int Connect([MarshalAs(UnmanagedType.BStr)] string ldap_host, int ldap_port, int return_entries);
		[MethodImpl (MethodImplOptions.InternalCall)]
		[DispId(2)]
		public virtual extern void Disconnect();
		[DispId(3)]
		[MethodImpl (MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.BStr)]
		public virtual extern string Search([MarshalAs(UnmanagedType.BStr)] string cn_filter, [MarshalAs(UnmanagedType.BStr)] string search_base);
		[MethodImpl (MethodImplOptions.InternalCall)]
		[DispId(4)]
		public virtual extern int GetCertificate([MarshalAs(UnmanagedType.BStr)] string cn_filter, [MarshalAs(UnmanagedType.BStr)] string search_base, [MarshalAs(UnmanagedType.BStr)] string save_file_to, int entry_no);
		[DispId(5)]
		[MethodImpl (MethodImplOptions.InternalCall)]
		public virtual extern int GetSearchReturnCode();
		/// <summary>
		/// Attribute order on a member has no effect. Only the DispId value and the member's
		/// position matter for dispatch.
		/// </summary>
		[MethodImpl (MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.BStr)]
		[DispId(6)]
		public virtual extern string downloadHTTPFile([In] [MarshalAs(UnmanagedType.BStr)] string sourceUrl, [In] [MarshalAs(UnmanagedType.BStr)] string targetPath);
	}
}
