/* Stand-in for the advapi32 security-descriptor functions of the firewall utility's DCOM step (020): SIDs, ACLs and
   security descriptors in their Windows binary layouts (absolute descriptors hold pointers, self-relative ones
   offsets), worked on in memory. Failures set the Windows error code as errno, which Mono gives back as the last
   Win32 error. */
#include <errno.h>
#include <stdint.h>
#include <string.h>

#define ERROR_INSUFFICIENT_BUFFER 122
#define ERROR_INVALID_PARAMETER 87
#define ERROR_INVALID_ACL 1336
#define ERROR_INVALID_SID 1337
#define ERROR_INVALID_SECURITY_DESCR 1338
#define ERROR_ALLOTTED_SPACE_EXCEEDED 1344

#define SE_OWNER_DEFAULTED 0x0001
#define SE_GROUP_DEFAULTED 0x0002
#define SE_DACL_PRESENT 0x0004
#define SE_DACL_DEFAULTED 0x0008
#define SE_SACL_PRESENT 0x0010
#define SE_SACL_DEFAULTED 0x0020
#define SE_SELF_RELATIVE 0x8000

typedef struct { uint8_t Revision, SubAuthorityCount, IdentifierAuthority[6]; uint32_t SubAuthority[1]; } SID;
typedef struct { uint8_t AclRevision, Sbz1; uint16_t AclSize, AceCount, Sbz2; } ACL;
typedef struct { uint8_t AceType, AceFlags; uint16_t AceSize; } ACE_HEADER;
typedef struct { uint8_t Revision, Sbz1; uint16_t Control; SID *Owner, *Group; ACL *Sacl, *Dacl; } SD_ABSOLUTE;
typedef struct { uint8_t Revision, Sbz1; uint16_t Control; uint32_t Owner, Group, Sacl, Dacl; } SD_RELATIVE;
typedef struct { uint32_t AceCount, AclBytesInUse, AclBytesFree; } ACL_SIZE_INFORMATION;

static int fail(int code) { errno = code; return 0; }

static uint32_t sid_length(const SID *sid) { return 8 + 4u * sid->SubAuthorityCount; }

static uint32_t acl_bytes_in_use(const ACL *acl)
{
	const uint8_t *p = (const uint8_t *)acl + sizeof(ACL);
	uint32_t i;
	for (i = 0; i < acl->AceCount; i++)
		p += ((const ACE_HEADER *)p)->AceSize;
	return (uint32_t)(p - (const uint8_t *)acl);
}

/* The owner, group, SACL and DACL of either form, as pointers. */
static void *sd_part(const void *sd, int which)
{
	const SD_ABSOLUTE *a = sd;
	if (a->Control & SE_SELF_RELATIVE) {
		const SD_RELATIVE *r = sd;
		uint32_t off = which == 0 ? r->Owner : which == 1 ? r->Group : which == 2 ? r->Sacl : r->Dacl;
		return off ? (uint8_t *)sd + off : 0;
	}
	return which == 0 ? (void *)a->Owner : which == 1 ? (void *)a->Group : which == 2 ? (void *)a->Sacl : (void *)a->Dacl;
}

int IsValidSid(const SID *sid)
{
	if (!sid || sid->Revision != 1 || sid->SubAuthorityCount > 15)
		return fail(ERROR_INVALID_SID);
	return 1;
}

int EqualSid(const SID *a, const SID *b)
{
	errno = 0;
	return sid_length(a) == sid_length(b) && memcmp(a, b, sid_length(a)) == 0;
}

int CreateWellKnownSid(int type, const SID *domain, SID *sid, uint32_t *cbSid)
{
	static const struct { int type; uint8_t authority; uint8_t count; uint32_t sub[2]; } known[] = {
		{ 1, 1, 1, { 0, 0 } },      /* WinWorldSid S-1-1-0 */
		{ 13, 5, 1, { 7, 0 } },     /* WinAnonymousSid S-1-5-7 */
		{ 22, 5, 1, { 18, 0 } },    /* WinLocalSystemSid S-1-5-18 */
		{ 26, 5, 2, { 32, 544 } },  /* WinBuiltinAdministratorsSid S-1-5-32-544 */
	};
	unsigned i;
	for (i = 0; i < sizeof known / sizeof known[0]; i++) {
		uint32_t need = 8 + 4u * known[i].count;
		if (known[i].type != type)
			continue;
		if (*cbSid < need) {
			*cbSid = need;
			return fail(ERROR_INSUFFICIENT_BUFFER);
		}
		memset(sid, 0, need);
		sid->Revision = 1;
		sid->SubAuthorityCount = known[i].count;
		sid->IdentifierAuthority[5] = known[i].authority;
		memcpy(sid->SubAuthority, known[i].sub, 4u * known[i].count);
		*cbSid = need;
		return 1;
	}
	return fail(ERROR_INVALID_PARAMETER);
}

int InitializeSecurityDescriptor(SD_ABSOLUTE *sd, uint32_t revision)
{
	if (revision != 1)
		return fail(ERROR_INVALID_PARAMETER);
	memset(sd, 0, sizeof *sd);
	sd->Revision = 1;
	return 1;
}

int GetSecurityDescriptorControl(const SD_ABSOLUTE *sd, uint16_t *control, uint32_t *revision)
{
	*control = sd->Control;
	*revision = sd->Revision;
	return 1;
}

int GetSecurityDescriptorOwner(const SD_ABSOLUTE *sd, SID **owner, int32_t *defaulted)
{
	*owner = sd_part(sd, 0);
	*defaulted = (sd->Control & SE_OWNER_DEFAULTED) != 0;
	return 1;
}

int GetSecurityDescriptorGroup(const SD_ABSOLUTE *sd, SID **group, int32_t *defaulted)
{
	*group = sd_part(sd, 1);
	*defaulted = (sd->Control & SE_GROUP_DEFAULTED) != 0;
	return 1;
}

int GetSecurityDescriptorSacl(const SD_ABSOLUTE *sd, int32_t *present, ACL **sacl, int32_t *defaulted)
{
	*present = (sd->Control & SE_SACL_PRESENT) != 0;
	if (*present) {
		*sacl = sd_part(sd, 2);
		*defaulted = (sd->Control & SE_SACL_DEFAULTED) != 0;
	}
	return 1;
}

int GetSecurityDescriptorDacl(const SD_ABSOLUTE *sd, int32_t *present, ACL **dacl, int32_t *defaulted)
{
	*present = (sd->Control & SE_DACL_PRESENT) != 0;
	if (*present) {
		*dacl = sd_part(sd, 3);
		*defaulted = (sd->Control & SE_DACL_DEFAULTED) != 0;
	}
	return 1;
}

static int set_flags(SD_ABSOLUTE *sd, uint16_t flag, int on)
{
	if (sd->Control & SE_SELF_RELATIVE)
		return fail(ERROR_INVALID_SECURITY_DESCR);
	sd->Control = on ? (sd->Control | flag) : (sd->Control & ~flag);
	return 1;
}

int SetSecurityDescriptorOwner(SD_ABSOLUTE *sd, SID *owner, int32_t defaulted)
{
	if (!set_flags(sd, SE_OWNER_DEFAULTED, defaulted))
		return 0;
	sd->Owner = owner;
	return 1;
}

int SetSecurityDescriptorGroup(SD_ABSOLUTE *sd, SID *group, int32_t defaulted)
{
	if (!set_flags(sd, SE_GROUP_DEFAULTED, defaulted))
		return 0;
	sd->Group = group;
	return 1;
}

int SetSecurityDescriptorSacl(SD_ABSOLUTE *sd, int32_t present, ACL *sacl, int32_t defaulted)
{
	if (!set_flags(sd, SE_SACL_PRESENT, present) || !set_flags(sd, SE_SACL_DEFAULTED, present && defaulted))
		return 0;
	sd->Sacl = present ? sacl : 0;
	return 1;
}

int SetSecurityDescriptorDacl(SD_ABSOLUTE *sd, int32_t present, ACL *dacl, int32_t defaulted)
{
	if (!set_flags(sd, SE_DACL_PRESENT, present) || !set_flags(sd, SE_DACL_DEFAULTED, present && defaulted))
		return 0;
	sd->Dacl = present ? dacl : 0;
	return 1;
}

int InitializeAcl(ACL *acl, uint32_t length, uint32_t revision)
{
	if (length < sizeof(ACL) || length > 0xffff || (revision != 2 && revision != 4))
		return fail(ERROR_INVALID_PARAMETER);
	memset(acl, 0, sizeof *acl);
	acl->AclRevision = (uint8_t)revision;
	acl->AclSize = (uint16_t)(length & ~3u);
	return 1;
}

int GetAclInformation(const ACL *acl, void *info, uint32_t length, int infoClass)
{
	ACL_SIZE_INFORMATION *s = info;
	if (!acl)
		return fail(ERROR_INVALID_ACL);
	if (infoClass != 2 || length < sizeof *s)
		return fail(ERROR_INVALID_PARAMETER);
	s->AceCount = acl->AceCount;
	s->AclBytesInUse = acl_bytes_in_use(acl);
	s->AclBytesFree = acl->AclSize - s->AclBytesInUse;
	return 1;
}

/* Inserts the ACEs of the list before ACE number startIndex (at the end when there are fewer). */
int AddAce(ACL *acl, uint32_t revision, uint32_t startIndex, const void *aceList, uint32_t length)
{
	uint8_t *p = (uint8_t *)acl + sizeof(ACL);
	uint32_t used = acl_bytes_in_use(acl), i, count = 0;
	const uint8_t *q;
	if (used + length > acl->AclSize)
		return fail(ERROR_ALLOTTED_SPACE_EXCEEDED);
	for (q = aceList; q < (const uint8_t *)aceList + length; q += ((const ACE_HEADER *)q)->AceSize) {
		if (((const ACE_HEADER *)q)->AceSize < sizeof(ACE_HEADER))
			return fail(ERROR_INVALID_PARAMETER);
		count++;
	}
	for (i = 0; i < startIndex && i < acl->AceCount; i++)
		p += ((ACE_HEADER *)p)->AceSize;
	memmove(p + length, p, (size_t)((uint8_t *)acl + used - p));
	memcpy(p, aceList, length);
	acl->AceCount += (uint16_t)count;
	return 1;
}

uint32_t GetSecurityDescriptorLength(const SD_ABSOLUTE *sd)
{
	const SID *owner = sd_part(sd, 0), *group = sd_part(sd, 1);
	const ACL *sacl = (sd->Control & SE_SACL_PRESENT) ? sd_part(sd, 2) : 0;
	const ACL *dacl = (sd->Control & SE_DACL_PRESENT) ? sd_part(sd, 3) : 0;
	return (uint32_t)sizeof(SD_RELATIVE) + (owner ? sid_length(owner) : 0) + (group ? sid_length(group) : 0) +
		(sacl ? sacl->AclSize : 0) + (dacl ? dacl->AclSize : 0);
}

/* Packs the parts after the header in the order SACL, DACL, owner, group. */
int MakeSelfRelativeSD(const SD_ABSOLUTE *sd, SD_RELATIVE *out, uint32_t *length)
{
	uint32_t need, off = sizeof(SD_RELATIVE);
	const SID *owner, *group;
	const ACL *sacl, *dacl;
	if (sd->Control & SE_SELF_RELATIVE)
		return fail(ERROR_INVALID_SECURITY_DESCR);
	need = GetSecurityDescriptorLength(sd);
	if (*length < need) {
		*length = need;
		return fail(ERROR_INSUFFICIENT_BUFFER);
	}
	owner = sd->Owner; group = sd->Group;
	sacl = (sd->Control & SE_SACL_PRESENT) ? sd->Sacl : 0;
	dacl = (sd->Control & SE_DACL_PRESENT) ? sd->Dacl : 0;
	memset(out, 0, sizeof *out);
	out->Revision = sd->Revision;
	out->Control = sd->Control | SE_SELF_RELATIVE;
	if (sacl) { out->Sacl = off; memcpy((uint8_t *)out + off, sacl, sacl->AclSize); off += sacl->AclSize; }
	if (dacl) { out->Dacl = off; memcpy((uint8_t *)out + off, dacl, dacl->AclSize); off += dacl->AclSize; }
	if (owner) { out->Owner = off; memcpy((uint8_t *)out + off, owner, sid_length(owner)); off += sid_length(owner); }
	if (group) { out->Group = off; memcpy((uint8_t *)out + off, group, sid_length(group)); off += sid_length(group); }
	*length = off;
	return 1;
}
