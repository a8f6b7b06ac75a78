/* Stands in for conj32.dll's design, called by ConjointUtility.RunConj32 (ConjointLib) to build the
 * full-profile, fractional design of a conjoint study. Called positionally as
 * design(ierr, <empty file>, <output file>, <design spec>, <empty file>, NULL, 12, 83):
 *   spec (StudyDesign.OutputForConj32): nAttr, then per attribute "A<i>", "<levels> <ordering> 0",
 *        one "A<i>L<j>" line per level, then "1".
 *   out:  one profile a line, nAttr 0-based level indices separated by single spaces.
 * The design is an orthogonal main-effects plan: the linear orthogonal array OA(s^k) over GF(s)
 * (s prime, s >= every attribute's level count), each column collapsed onto its attribute's levels
 * (level = symbol mod levels, which keeps proportional frequencies), with the fewest runs that
 * still give 1 + sum(levels - 1) profiles; the full factorial is used where it is smaller.
 * ierr gets 0, 46 (spec missing or unreadable), 47 (attribute with < 2 levels),
 * 48 (fewer than 2 attributes) or 42 (no design found). */
#include <stdio.h>
#include <stdlib.h>
#include <stdint.h>

#define MAXATTR 64

static int read_spec(const char *path, int *nattr, int *levels)
{
    FILE *f = path ? fopen(path, "r") : NULL;
    char line[512];
    int i, j, ord, z;
    if (!f) return 46;
    if (!fgets(line, sizeof line, f) || sscanf(line, "%d", nattr) != 1 || *nattr < 0 || *nattr > MAXATTR) {
        fclose(f);
        return 46;
    }
    for (i = 0; i < *nattr; i++) {
        if (!fgets(line, sizeof line, f) || !fgets(line, sizeof line, f) ||
            sscanf(line, "%d %d %d", &levels[i], &ord, &z) < 1) {
            fclose(f);
            return 46;
        }
        for (j = 0; j < levels[i]; j++)
            if (!fgets(line, sizeof line, f)) { fclose(f); return 46; }
    }
    fclose(f);
    return 0;
}

void design(int64_t *ierr, const char *arrdb, const char *conjpre, const char *forinp,
            const char *arrmn, const char *diag, int32_t *n1, int32_t *n2)
{
    static const int primes[] = {2, 3, 5, 7, 11, 13};
    int nattr = 0, levels[MAXATTR], need = 1, maxl = 0, i, j, p, k;
    long full = 1, best = -1, r;
    int best_s = 0, best_k = 0;
    FILE *out;
    (void)arrdb; (void)arrmn; (void)diag; (void)n1; (void)n2;

    *ierr = read_spec(forinp, &nattr, levels);
    if (*ierr) return;
    if (nattr < 2) { *ierr = 48; return; }
    for (i = 0; i < nattr; i++) {
        if (levels[i] < 2) { *ierr = 47; return; }
        need += levels[i] - 1;
        if (levels[i] > maxl) maxl = levels[i];
        if (full < 1000000) full *= levels[i];
    }

    /* Smallest OA(s^k) with enough columns and runs. */
    for (p = 0; p < (int)(sizeof primes / sizeof primes[0]); p++) {
        int s = primes[p];
        long runs = s, cols = 1;
        if (s < maxl) continue;
        for (k = 1; k <= 8; k++) {
            if (cols >= nattr && runs >= need) {
                if (best < 0 || runs < best) { best = runs; best_s = s; best_k = k; }
                break;
            }
            runs *= s;
            cols = cols * s + 1;
        }
    }

    out = fopen(conjpre, "w");
    if (!out) { *ierr = 46; return; }

    if (best < 0 || full <= best) {
        /* Full factorial, last attribute fastest. */
        int idx[MAXATTR] = {0};
        if (full >= 1000000) { fclose(out); *ierr = 42; return; }
        for (r = 0; r < full; r++) {
            for (i = 0; i < nattr; i++) fprintf(out, i ? " %d" : "%d", idx[i]);
            fputc('\n', out);
            for (i = nattr - 1; i >= 0; i--) {
                if (++idx[i] < levels[i]) break;
                idx[i] = 0;
            }
        }
        fclose(out);
        return;
    }

    {
        /* Columns: the nonzero vectors c of GF(s)^k whose first nonzero entry is 1; the row of x
         * holds c.x mod s. Columns with a single nonzero entry (the basic factors) come first. */
        int s = best_s, col[MAXATTR][8], ncol = 0, x[8], c[8];
        long total = 1;
        for (k = 0; k < best_k; k++) total *= s;
        for (k = best_k - 1; k >= 0 && ncol < nattr; k--) {
            for (j = 0; j < best_k; j++) col[ncol][j] = (j == k);
            ncol++;
        }
        for (r = 1; r < total && ncol < nattr; r++) {
            long v = r;
            int nz = 0, first = -1;
            for (j = best_k - 1; j >= 0; j--) { c[j] = (int)(v % s); v /= s; }
            for (j = 0; j < best_k; j++) if (c[j]) { nz++; if (first < 0) first = j; }
            if (nz < 2 || c[first] != 1) continue;
            for (j = 0; j < best_k; j++) col[ncol][j] = c[j];
            ncol++;
        }
        if (ncol < nattr) { fclose(out); *ierr = 42; return; }
        for (r = 0; r < total; r++) {
            long v = r;
            for (j = best_k - 1; j >= 0; j--) { x[j] = (int)(v % s); v /= s; }
            for (i = 0; i < nattr; i++) {
                int sym = 0;
                for (j = 0; j < best_k; j++) sym += col[i][j] * x[j];
                fprintf(out, i ? " %d" : "%d", (sym % s) % levels[i]);
            }
            fputc('\n', out);
        }
    }
    fclose(out);
}
