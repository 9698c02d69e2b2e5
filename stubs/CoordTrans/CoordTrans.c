/*
 * Stand-in for Map 3D's native projection engine CoordTrans.dll (not to be had here).
 * Mono loads it for "CoordTrans.dll" through the dllmap in UtilityCMath.dll.config and in the
 * host stand-in's acad.exe.config. It keeps the workspace, source and destination codes and hands
 * the transform on to PROJ (Debian's libproj).
 *
 * Codes: LL-JGD2K (JGD2000 lon/lat), LL-JPNGSI-Grid (Tokyo datum lon/lat),
 *        JGD2K-nn-7P, nn 01-19 (JGD2000 / Japan plane rectangular zone nn).
 * Strings are two-byte characters (UTF-16), zero-terminated.
 * Points: X in is longitude, Y latitude; X out is easting, Y northing.
 *
 * Return convention of the int functions: 0 on success, else an error code:
 *   ADE_ERR_CODE      1  the code is not one this engine knows
 *   ADE_ERR_NOT_SET   2  ade_projptforward without a source or destination code
 *   ADE_ERR_TRANSFORM 3  PROJ could not make or run the transform
 */
#include <math.h>
#include <proj.h>
#include <stdint.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>

#define ADE_ERR_CODE 1
#define ADE_ERR_NOT_SET 2
#define ADE_ERR_TRANSFORM 3
#define CODE_MAX 64

static uint16_t ws_code[CODE_MAX], src_code[CODE_MAX], dest_code[CODE_MAX];

/* The PROJ name of a code, written to crs; returns 0 when the code is unknown. */
static int crs_of(const uint16_t *code, char *crs)
{
    char a[CODE_MAX];
    int i;
    for (i = 0; i < CODE_MAX - 1 && code[i]; i++) {
        if (code[i] > 127) return 0;
        a[i] = (char)code[i];
    }
    a[i] = 0;
    if (strcmp(a, "LL-JGD2K") == 0) { strcpy(crs, "EPSG:4612"); return 1; }
    if (strcmp(a, "LL-JPNGSI-Grid") == 0) { strcpy(crs, "EPSG:4301"); return 1; }
    if (strlen(a) == 11 && strncmp(a, "JGD2K-", 6) == 0 && strcmp(a + 8, "-7P") == 0
        && a[6] >= '0' && a[6] <= '1' && a[7] >= '0' && a[7] <= '9') {
        i = (a[6] - '0') * 10 + (a[7] - '0');
        if (i < 1 || i > 19) return 0;
        sprintf(crs, "EPSG:%d", 2442 + i); /* EPSG 2443-2461: zones I-XIX */
        return 1;
    }
    return 0;
}

static int set_code(uint16_t *kept, const uint16_t *code, int allow_empty)
{
    char crs[32];
    int n = 0;
    if (!(allow_empty && code[0] == 0) && !crs_of(code, crs)) return ADE_ERR_CODE;
    while (n < CODE_MAX - 1 && code[n]) { kept[n] = code[n]; n++; }
    kept[n] = 0;
    return 0;
}

/*
 * The workspace code is the process's, as with the one engine of the host: it is kept in the
 * environment (ADE_WSCODE), so that each copy of this library loaded in the process (beside
 * acad.exe, beside a plug-in's UtilityCMath.dll) reads what any of them set.
 */
int ade_projsetwscode(const uint16_t *code)
{
    char a[CODE_MAX];
    int i, rc = set_code(ws_code, code, 1);
    if (rc) return rc;
    for (i = 0; ws_code[i]; i++) a[i] = (char)ws_code[i];
    a[i] = 0;
    setenv("ADE_WSCODE", a, 1);
    return 0;
}

const uint16_t *ade_projgetwscode(void)
{
    const char *a = getenv("ADE_WSCODE");
    int i = 0;
    while (a && i < CODE_MAX - 1 && a[i]) { ws_code[i] = (unsigned char)a[i]; i++; }
    ws_code[i] = 0;
    return ws_code;
}
int ade_projsetsrc(const uint16_t *code) { return set_code(src_code, code, 0); }
int ade_projsetdest(const uint16_t *code) { return set_code(dest_code, code, 0); }

/* in: X, Y, Z of the source point; out: X, Y, Z in the destination system. */
int ade_projptforward(const double *in, double *out)
{
    char from[32], to[32];
    PJ_CONTEXT *ctx;
    PJ *raw, *pj;
    PJ_COORD c;
    int rc = 0;
    if (!crs_of(src_code, from) || !crs_of(dest_code, to)) return ADE_ERR_NOT_SET;
    ctx = proj_context_create();
    raw = proj_create_crs_to_crs(ctx, from, to, NULL);
    pj = raw ? proj_normalize_for_visualization(ctx, raw) : NULL;
    if (!pj) {
        rc = ADE_ERR_TRANSFORM;
    } else {
        c = proj_trans(pj, PJ_FWD, proj_coord(in[0], in[1], in[2], 0));
        if (c.v[0] == HUGE_VAL || proj_errno(pj)) {
            rc = ADE_ERR_TRANSFORM;
        } else {
            out[0] = c.v[0];
            out[1] = c.v[1];
            out[2] = c.v[2];
        }
    }
    if (pj) proj_destroy(pj);
    if (raw) proj_destroy(raw);
    proj_context_destroy(ctx);
    return rc;
}
