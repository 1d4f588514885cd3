/* Stand-in for shell32!SHGetFolderPathA/W: the shell folders of a Windows tree rooted at the environment variable
   SHELL32_STANDIN_ROOT (default "C:"); with a root starting with '/', the folders are joined with '/'. Folders
   other than those below (the ones control files name) are refused with E_FAIL. */
#include <stdint.h>
#include <stdlib.h>
#include <string.h>
#include <stdio.h>

#define E_FAIL ((int32_t)0x80004005)
#define MAX_PATH 260

static const char *folder_of(int csidl)
{
	switch (csidl & 0xff) {
	case 0x24: return "Windows";
	case 0x25: return "Windows|system32";
	case 0x26: return "Program Files";
	case 0x2b: return "Program Files|Common Files";
	case 0x2f: return "ProgramData|Microsoft|Windows|Start Menu|Programs|Administrative Tools";
	case 0x30: return "Users|Default|AppData|Roaming|Microsoft|Windows|Start Menu|Programs|Administrative Tools";
	}
	return 0;
}

static int32_t folder_path(int csidl, char *out)
{
	const char *root = getenv("SHELL32_STANDIN_ROOT");
	const char *folder = folder_of(csidl);
	char sep;
	size_t i, n;
	if (!root || !*root)
		root = "C:";
	out[0] = 0;
	if (!folder || strlen(root) + strlen(folder) + 2 > MAX_PATH)
		return E_FAIL;
	sep = root[0] == '/' ? '/' : '\\';
	snprintf(out, MAX_PATH, "%s%c%s", root, sep, folder);
	for (i = 0, n = strlen(out); i < n; i++)
		if (out[i] == '|')
			out[i] = sep;
	return 0;
}

int32_t SHGetFolderPathA(void *hwnd, int csidl, void *token, uint32_t flags, char *path)
{
	return folder_path(csidl, path);
}

int32_t SHGetFolderPathW(void *hwnd, int csidl, void *token, uint32_t flags, uint16_t *path)
{
	char buf[MAX_PATH];
	int32_t hr = folder_path(csidl, buf);
	size_t i;
	for (i = 0; buf[i]; i++)
		path[i] = (unsigned char)buf[i];
	path[i] = 0;
	return hr;
}
