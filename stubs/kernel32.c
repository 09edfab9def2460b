/* Stand-in for kernel32 on Linux: the two entry points that IniClass declares,
 * GetPrivateProfileStringA and WritePrivateProfileStringA, working on the INI file itself.
 * The .vbproj builds it into libkernel32.so beside the program where the OS isn't Windows. */
#include <ctype.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>

typedef struct { const char *start; size_t len, full; } Line; /* len: without the line end; full: with it */

/* Backslashes in the file name are folder separators. */
static char *unix_path(const char *file) {
	char *path = strdup(file), *c;
	for (c = path; *c; c++) if (*c == '\\') *c = '/';
	return path;
}

static char *load(const char *path, size_t *size) {
	FILE *f = fopen(path, "rb");
	char *data;
	long n;
	if (!f) return NULL;
	fseek(f, 0, SEEK_END);
	n = ftell(f);
	fseek(f, 0, SEEK_SET);
	data = malloc(n + 1);
	*size = fread(data, 1, n, f);
	fclose(f);
	return data;
}

static int split(const char *data, size_t size, Line **out) {
	int n = 0, cap = 16;
	size_t i = 0;
	Line *lines = malloc(cap * sizeof *lines);
	while (i < size) {
		const char *nl = memchr(data + i, '\n', size - i);
		size_t full = nl ? (size_t)(nl - data - i) + 1 : size - i, len = full;
		if (nl) len--;
		if (nl && len && data[i + len - 1] == '\r') len--;
		if (n == cap) lines = realloc(lines, (cap *= 2) * sizeof *lines);
		lines[n].start = data + i;
		lines[n].len = len;
		lines[n].full = full;
		n++;
		i += full;
	}
	*out = lines;
	return n;
}

static const char *trim(const char *s, size_t *len) {
	while (*len && isspace((unsigned char)*s)) s++, (*len)--;
	while (*len && isspace((unsigned char)s[*len - 1])) (*len)--;
	return s;
}

static int same(const char *s, size_t len, const char *name) {
	size_t nlen = strlen(name);
	s = trim(s, &len);
	name = trim(name, &nlen);
	return len == nlen && strncasecmp(s, name, len) == 0;
}

static int is_header(const Line *l, const char **name, size_t *nlen) {
	size_t len = l->len;
	const char *s = trim(l->start, &len), *end;
	if (!len || *s != '[' || !(end = memchr(s, ']', len))) return 0;
	*name = s + 1;
	*nlen = end - s - 1;
	return 1;
}

/* The header of the section in *first and the line after its last line in *end; 0 when absent. */
static int find_section(const Line *lines, int n, const char *section, int *first, int *end) {
	const char *name;
	size_t nlen;
	int i;
	for (*first = -1, i = 0; i < n; i++) {
		if (!is_header(&lines[i], &name, &nlen)) continue;
		if (*first >= 0) break;
		if (same(name, nlen, section)) *first = i;
	}
	*end = i;
	return *first >= 0;
}

/* The key's line within the section, or -1; the value after '=' in value and vlen. */
static int find_key(const Line *lines, int first, int end, const char *key, const char **value, size_t *vlen) {
	int i;
	for (i = first + 1; i < end; i++) {
		const char *eq = memchr(lines[i].start, '=', lines[i].len);
		if (!eq || !same(lines[i].start, eq - lines[i].start, key)) continue;
		*vlen = lines[i].len - (eq + 1 - lines[i].start);
		*value = trim(eq + 1, vlen);
		return i;
	}
	return -1;
}

unsigned int GetPrivateProfileStringA(const char *section, const char *key, const char *def, char *buffer, unsigned int size, const char *file) {
	char *path = unix_path(file), *data;
	const char *value = def ? def : "";
	size_t vlen = strlen(value), fsize;
	Line *lines = NULL;
	int first, end;
	unsigned int chars;
	if ((data = load(path, &fsize))) {
		int n = split(data, fsize, &lines);
		if (find_section(lines, n, section, &first, &end)) find_key(lines, first, end, key, &value, &vlen);
	}
	if (size == 0) vlen = 0;
	else {
		if (vlen > size - 1) vlen = size - 1;
		memmove(buffer, value, vlen);
		buffer[vlen] = 0;
	}
	free(lines);
	free(data);
	free(path);
	/* Mono passes Ansi strings as UTF-8, and IniClass cuts the returned buffer by characters. */
	for (chars = 0; vlen; vlen--) chars += (buffer[vlen - 1] & 0xC0) != 0x80;
	return chars;
}

/* A value sets the key, a NULL value removes the key, a NULL key removes the section. */
int WritePrivateProfileStringA(const char *section, const char *key, const char *value, const char *file) {
	char *path = unix_path(file), *data;
	const char *eol = "\r\n", *v;
	size_t fsize = 0, vlen;
	Line *lines = NULL;
	int n = 0, i, first = -1, end = -1, found, k = -1, last = -1;
	FILE *f;
	data = load(path, &fsize);
	if (!data && (!key || !value)) {
		free(path);
		return 1;
	}
	if (data) n = split(data, fsize, &lines);
	if (n && lines[0].full == lines[0].len + 1) eol = "\n";
	found = find_section(lines, n, section, &first, &end);
	if (found && key) k = find_key(lines, first, end, key, &v, &vlen);
	if (found && key && value && k < 0)
		for (last = first, i = first + 1; i < end; i++) {
			size_t len = lines[i].len;
			if (trim(lines[i].start, &len), len) last = i;
		}
	if (!(f = fopen(path, "wb"))) {
		free(lines);
		free(data);
		free(path);
		return 0;
	}
	for (i = 0; i < n; i++) {
		if (found && !key && i >= first && i < end) continue;
		if (i == k) {
			if (value) fprintf(f, "%s=%s%.*s", key, value, (int)(lines[i].full - lines[i].len), lines[i].start + lines[i].len);
			continue;
		}
		fwrite(lines[i].start, 1, lines[i].full, f);
		if (i == last) fprintf(f, "%s%s=%s%s", lines[i].full == lines[i].len ? eol : "", key, value, eol);
	}
	if (!found && key && value)
		fprintf(f, "%s[%s]%s%s=%s%s", n && lines[n - 1].full == lines[n - 1].len ? eol : "", section, eol, key, value, eol);
	i = fclose(f);
	free(lines);
	free(data);
	free(path);
	return i == 0;
}
