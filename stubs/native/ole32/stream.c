/* Stand-in for ole32!CreateStreamOnHGlobal: a growable memory stream behind an IStream vtable
   (Read, Write, Seek, Stat; the other slots refuse with E_NOTIMPL). QueryInterface answers IUnknown,
   ISequentialStream and IStream. hGlobal must be 0 (the stream allocates its own memory). */
#include <stdlib.h>
#include <string.h>
#include <stdint.h>

typedef int32_t HRESULT;
typedef struct { uint32_t d1; uint16_t d2, d3; uint8_t d4[8]; } GUID;
#define S_OK 0
#define E_NOTIMPL ((HRESULT)0x80004001)
#define E_NOINTERFACE ((HRESULT)0x80004002)
#define E_INVALIDARG ((HRESULT)0x80070057)

typedef struct MemStream MemStream;
typedef struct {
	HRESULT (*QueryInterface)(MemStream *, const GUID *, void **);
	uint32_t (*AddRef)(MemStream *);
	uint32_t (*Release)(MemStream *);
	HRESULT (*Read)(MemStream *, void *, uint32_t, uint32_t *);
	HRESULT (*Write)(MemStream *, const void *, uint32_t, uint32_t *);
	HRESULT (*Seek)(MemStream *, int64_t, uint32_t, uint64_t *);
	HRESULT (*SetSize)(MemStream *, uint64_t);
	HRESULT (*CopyTo)(MemStream *, void *, uint64_t, uint64_t *, uint64_t *);
	HRESULT (*Commit)(MemStream *, uint32_t);
	HRESULT (*Revert)(MemStream *);
	HRESULT (*LockRegion)(MemStream *, uint64_t, uint64_t, uint32_t);
	HRESULT (*UnlockRegion)(MemStream *, uint64_t, uint64_t, uint32_t);
	HRESULT (*Stat)(MemStream *, void *, uint32_t);
	HRESULT (*Clone)(MemStream *, MemStream **);
} MemStreamVtbl;

struct MemStream {
	const MemStreamVtbl *vtbl;
	uint32_t refs;
	unsigned char *data;
	uint64_t size, cap, pos;
};

static int is_iid(const GUID *g, uint32_t d1)
{
	static const uint8_t tail[8] = { 0xC0, 0, 0, 0, 0, 0, 0, 0x46 };
	return g->d1 == d1 && g->d2 == 0 && g->d3 == 0 && memcmp(g->d4, tail, 8) == 0;
}

static uint32_t ms_AddRef(MemStream *s) { return ++s->refs; }

static uint32_t ms_Release(MemStream *s)
{
	uint32_t n = --s->refs;
	if (n == 0) { free(s->data); free(s); }
	return n;
}

static HRESULT ms_QueryInterface(MemStream *s, const GUID *iid, void **out)
{
	/* IUnknown 00000000, ISequentialStream 0c0a30, IStream 0000000c */
	if (is_iid(iid, 0x00000000) || is_iid(iid, 0x0c7a30) || is_iid(iid, 0x0000000c)) {
		*out = s; ms_AddRef(s); return S_OK;
	}
	*out = 0;
	return E_NOINTERFACE;
}

static HRESULT ms_Read(MemStream *s, void *pv, uint32_t cb, uint32_t *pcb)
{
	uint64_t left = s->pos < s->size ? s->size - s->pos : 0;
	uint32_t n = cb < left ? cb : (uint32_t)left;
	memcpy(pv, s->data + s->pos, n);
	s->pos += n;
	if (pcb) *pcb = n;
	return S_OK;
}

static HRESULT ms_Write(MemStream *s, const void *pv, uint32_t cb, uint32_t *pcb)
{
	if (s->pos + cb > s->cap) {
		uint64_t cap = (s->pos + cb) * 2;
		unsigned char *d = realloc(s->data, cap);
		if (!d) return (HRESULT)0x8007000E;
		s->data = d; s->cap = cap;
	}
	memcpy(s->data + s->pos, pv, cb);
	s->pos += cb;
	if (s->pos > s->size) s->size = s->pos;
	if (pcb) *pcb = cb;
	return S_OK;
}

static HRESULT ms_Seek(MemStream *s, int64_t move, uint32_t origin, uint64_t *newpos)
{
	int64_t base = origin == 0 ? 0 : origin == 1 ? (int64_t)s->pos : (int64_t)s->size;
	if (origin > 2 || base + move < 0) return E_INVALIDARG;
	s->pos = (uint64_t)(base + move);
	if (newpos) *newpos = s->pos;
	return S_OK;
}

static HRESULT ms_SetSize(MemStream *s, uint64_t n) { return E_NOTIMPL; }
static HRESULT ms_CopyTo(MemStream *s, void *t, uint64_t n, uint64_t *r, uint64_t *w) { return E_NOTIMPL; }
static HRESULT ms_Commit(MemStream *s, uint32_t f) { return S_OK; }
static HRESULT ms_Revert(MemStream *s) { return E_NOTIMPL; }
static HRESULT ms_Lock(MemStream *s, uint64_t o, uint64_t n, uint32_t t) { return E_NOTIMPL; }
static HRESULT ms_Stat(MemStream *s, void *st, uint32_t f) { return E_NOTIMPL; }
static HRESULT ms_Clone(MemStream *s, MemStream **c) { *c = 0; return E_NOTIMPL; }

static const MemStreamVtbl ms_vtbl = {
	ms_QueryInterface, ms_AddRef, ms_Release, ms_Read, ms_Write, ms_Seek, ms_SetSize, ms_CopyTo,
	ms_Commit, ms_Revert, ms_Lock, ms_Lock, ms_Stat, ms_Clone
};

HRESULT CreateStreamOnHGlobal(void *hGlobal, int fDeleteOnRelease, MemStream **ppstm)
{
	MemStream *s;
	if (!ppstm) return E_INVALIDARG;
	*ppstm = 0;
	if (hGlobal) return E_INVALIDARG;
	s = calloc(1, sizeof *s);
	if (!s) return (HRESULT)0x8007000E;
	s->vtbl = &ms_vtbl;
	s->refs = 1;
	*ppstm = s;
	return S_OK;
}
