/* Stand-in for the CDoc COM server (CDoc.dll, a Windows DLL) behind CDOCLib. Mono creates a
 * ComImport class through ole32's CoCreateInstance, which it loads from libole32.so on
 * LD_LIBRARY_PATH. Only LDAPQueryClass is served: an object with ILDAPQuery's dual vtable whose
 * Connect, GetCertificate and Disconnect do the LDAP work with libldap. The members that the
 * program does not call answer E_NOTIMPL. The setting CDOC_LDAP_SERVER (host:port) replaces the
 * host and port given to Connect. */
#include <ldap.h>
#include <stdint.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>

typedef int32_t HRESULT;
typedef uint16_t *BSTR;
typedef struct { uint32_t d1; uint16_t d2, d3; uint8_t d4[8]; } GUID;

#define S_OK 0
#define E_NOTIMPL ((HRESULT)0x80004001)
#define E_NOINTERFACE ((HRESULT)0x80004002)
#define E_POINTER ((HRESULT)0x80004003)
#define E_OUTOFMEMORY ((HRESULT)0x8007000E)
#define CLASS_E_CLASSNOTAVAILABLE ((HRESULT)0x80040111)

static const GUID CLSID_LDAPQuery = {0x65905644, 0x7438, 0x49F1, {0xA0, 0xE5, 0x46, 0x25, 0x1B, 0xAA, 0x83, 0x93}};
static const GUID IID_ILDAPQuery = {0xB40D907D, 0xB2DF, 0x4055, {0x94, 0x26, 0xAE, 0x15, 0x36, 0xA9, 0x78, 0x51}};
static const GUID IID_IUnknown = {0x00000000, 0, 0, {0xC0, 0, 0, 0, 0, 0, 0, 0x46}};
static const GUID IID_IDispatch = {0x00020400, 0, 0, {0xC0, 0, 0, 0, 0, 0, 0, 0x46}};

typedef struct LDAPQuery LDAPQuery;
typedef struct {
	HRESULT (*QueryInterface)(LDAPQuery *, const GUID *, void **);
	uint32_t (*AddRef)(LDAPQuery *);
	uint32_t (*Release)(LDAPQuery *);
	HRESULT (*GetTypeInfoCount)(LDAPQuery *);
	HRESULT (*GetTypeInfo)(LDAPQuery *);
	HRESULT (*GetIDsOfNames)(LDAPQuery *);
	HRESULT (*Invoke)(LDAPQuery *);
	HRESULT (*Connect)(LDAPQuery *, BSTR, int32_t, int32_t, int32_t *);
	HRESULT (*Disconnect)(LDAPQuery *);
	HRESULT (*Search)(LDAPQuery *);
	HRESULT (*GetCertificate)(LDAPQuery *, BSTR, BSTR, BSTR, int32_t, int32_t *);
	HRESULT (*GetSearchReturnCode)(LDAPQuery *, int32_t *);
	HRESULT (*downloadHTTPFile)(LDAPQuery *);
} LDAPQueryVtbl;

struct LDAPQuery {
	const LDAPQueryVtbl *vtbl;
	uint32_t refs;
	LDAP *ld;
	int entries;
	int search_code;
};

/* BSTR (UTF-16) to a new UTF-8 string. */
static char *utf8(BSTR s) {
	size_t n = 0;
	while (s && s[n]) n++;
	char *out = malloc(n * 3 + 1), *p = out;
	for (size_t i = 0; i < n; i++) {
		uint32_t c = s[i];
		if (c >= 0xD800 && c < 0xDC00 && i + 1 < n) c = 0x10000 + ((c - 0xD800) << 10) + (s[++i] - 0xDC00);
		if (c < 0x80) *p++ = c;
		else if (c < 0x800) { *p++ = 0xC0 | c >> 6; *p++ = 0x80 | (c & 0x3F); }
		else if (c < 0x10000) { *p++ = 0xE0 | c >> 12; *p++ = 0x80 | (c >> 6 & 0x3F); *p++ = 0x80 | (c & 0x3F); }
		else { *p++ = 0xF0 | c >> 18; *p++ = 0x80 | (c >> 12 & 0x3F); *p++ = 0x80 | (c >> 6 & 0x3F); *p++ = 0x80 | (c & 0x3F); }
	}
	*p = 0;
	return out;
}

static HRESULT QueryInterface(LDAPQuery *self, const GUID *iid, void **out) {
	if (!out) return E_POINTER;
	if (memcmp(iid, &IID_IUnknown, sizeof(GUID)) && memcmp(iid, &IID_IDispatch, sizeof(GUID)) && memcmp(iid, &IID_ILDAPQuery, sizeof(GUID))) {
		*out = NULL;
		return E_NOINTERFACE;
	}
	self->refs++;
	*out = self;
	return S_OK;
}

static uint32_t AddRef(LDAPQuery *self) { return ++self->refs; }

static HRESULT Disconnect(LDAPQuery *self) {
	if (self->ld) ldap_unbind_ext_s(self->ld, NULL, NULL);
	self->ld = NULL;
	return S_OK;
}

static uint32_t Release(LDAPQuery *self) {
	uint32_t refs = --self->refs;
	if (!refs) {
		Disconnect(self);
		free(self);
	}
	return refs;
}

static HRESULT NotImplemented(LDAPQuery *self) { (void)self; return E_NOTIMPL; }

/* Connects anonymously; return_entries limits how many entries a search brings. */
static HRESULT Connect(LDAPQuery *self, BSTR host, int32_t port, int32_t return_entries, int32_t *ret) {
	char url[512], *h = utf8(host);
	const char *server = getenv("CDOC_LDAP_SERVER");
	if (server && *server) snprintf(url, sizeof url, "ldap://%s", server);
	else snprintf(url, sizeof url, "ldap://%s:%d", h, port);
	free(h);
	Disconnect(self);
	int version = LDAP_VERSION3, rc = ldap_initialize(&self->ld, url);
	if (rc == LDAP_SUCCESS) {
		ldap_set_option(self->ld, LDAP_OPT_PROTOCOL_VERSION, &version);
		struct berval anonymous = {0, NULL};
		rc = ldap_sasl_bind_s(self->ld, NULL, LDAP_SASL_SIMPLE, &anonymous, NULL, NULL, NULL);
	}
	self->entries = return_entries;
	*ret = rc;
	return S_OK;
}

/* Searches search_base for cn_filter and writes the certificate of entry number entry_no to
 * save_file_to, whose backslashes are folder separators. Returns 0 when the file was written. */
static HRESULT GetCertificate(LDAPQuery *self, BSTR cn_filter, BSTR search_base, BSTR save_file_to, int32_t entry_no, int32_t *ret) {
	char *filter = utf8(cn_filter), *base = utf8(search_base), *path = utf8(save_file_to);
	char *attrs[] = {"userCertificate;binary", NULL};
	LDAPMessage *result = NULL;
	*ret = -1;
	if (self->ld) {
		self->search_code = ldap_search_ext_s(self->ld, base, LDAP_SCOPE_SUBTREE, filter, attrs, 0, NULL, NULL, NULL, self->entries, &result);
		LDAPMessage *entry = ldap_first_entry(self->ld, result);
		for (int i = 0; entry && i < entry_no; i++) entry = ldap_next_entry(self->ld, entry);
		struct berval **values = entry ? ldap_get_values_len(self->ld, entry, attrs[0]) : NULL;
		if (values && values[0]) {
			for (char *p = path; *p; p++) if (*p == '\\') *p = '/';
			FILE *file = fopen(path, "wb");
			if (file) {
				fwrite(values[0]->bv_val, 1, values[0]->bv_len, file);
				fclose(file);
				*ret = 0;
			}
		}
		ldap_value_free_len(values);
		ldap_msgfree(result);
	}
	free(filter);
	free(base);
	free(path);
	return S_OK;
}

static HRESULT GetSearchReturnCode(LDAPQuery *self, int32_t *ret) {
	*ret = self->search_code;
	return S_OK;
}

static const LDAPQueryVtbl vtbl = {
	QueryInterface, AddRef, Release, (void *)NotImplemented, (void *)NotImplemented, (void *)NotImplemented,
	(void *)NotImplemented, Connect, Disconnect, (void *)NotImplemented, GetCertificate, GetSearchReturnCode,
	(void *)NotImplemented};

HRESULT CoCreateInstance(const GUID *clsid, void *outer, uint32_t context, const GUID *iid, void **out) {
	(void)outer;
	(void)context;
	if (memcmp(clsid, &CLSID_LDAPQuery, sizeof(GUID))) return CLASS_E_CLASSNOTAVAILABLE;
	LDAPQuery *self = calloc(1, sizeof *self);
	if (!self) return E_OUTOFMEMORY;
	self->vtbl = &vtbl;
	HRESULT hr = QueryInterface(self, iid, out);
	if (hr != S_OK) free(self);
	return hr;
}
