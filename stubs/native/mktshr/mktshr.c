/* Stands in for MKTSHR.dll's mktshr, called by MktShr.rawRunMktShr (ConjointLib, through
 * ConjointUtility.RunMktShr) to simulate market shares from the respondents' part-worths.
 * The caller hands the new-products file in the first product slot and the existing-products file
 * in the second:
 *   existing: one product a line, "l0 l1 .. l(n-1) " (0-based levels), followed by its actual share
 *             as a fraction (0.25) when actual shares were given;
 *   new:      empty, or one product a line in the same form;
 *   forinp:   the design spec (StudyDesign.OutputForConj32), read for the level counts;
 *   pwgts[np]: respondent weights; pwmatrix[np*nprt]: part-worths, respondent by respondent, levels
 *             attribute by attribute; the part-worth file and base_pot_pkg are not needed.
 * A respondent's utility of a product is the sum of its levels' part-worths. In each scenario (the
 * existing products, plus one new product if there are any) the respondent's shares follow ityp:
 *   0 first choice (ties split), 1 share of utility U/sum U, 2 logit exp U/sum exp U,
 *   3 alpha rule U^a/sum U^a, a fitted (least squares) so the existing products' predicted shares
 *     best match the actual shares (a = 1 without actual shares);
 * (negative utilities count as 0 in rules 1 and 3; a respondent with no utility splits evenly)
 * and the scenario's shares are their weighted average, in percent.
 * Output: no new products: one line "0 s1 .. sN"; else one line per new product, in its order,
 * "s_new s1 .. sN". ierr gets 0 or 53 (a file missing or not matching the part-worths). */
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <stdint.h>
#include <math.h>

#define MAXATTR 64

static int read_spec(const char *path, int *nattr, int *levels)
{
    FILE *f = path ? fopen(path, "r") : NULL;
    char line[512];
    int i, j, ord, z;
    if (!f) return 53;
    if (!fgets(line, sizeof line, f) || sscanf(line, "%d", nattr) != 1 || *nattr < 1 || *nattr > MAXATTR) {
        fclose(f);
        return 53;
    }
    for (i = 0; i < *nattr; i++) {
        if (!fgets(line, sizeof line, f) || !fgets(line, sizeof line, f) ||
            sscanf(line, "%d %d %d", &levels[i], &ord, &z) < 1 || levels[i] < 1) {
            fclose(f);
            return 53;
        }
        for (j = 0; j < levels[i]; j++)
            if (!fgets(line, sizeof line, f)) { fclose(f); return 53; }
    }
    fclose(f);
    return 0;
}

/* Reads products (nattr level indices a line, optionally one share after them) until EOF or a
 * blank line. Returns the count, or -1 on a bad line. */
static long read_products(const char *path, int nattr, const int *levels, int **prods, double **shares, int *allshares)
{
    FILE *f = fopen(path, "r");
    char line[4096];
    long n = 0, cap = 16;
    int a;
    if (!f) return -1;
    *prods = malloc(sizeof(int) * cap * nattr);
    *shares = malloc(sizeof(double) * cap);
    *allshares = 1;
    while (fgets(line, sizeof line, f)) {
        char *p = line, *e;
        double s;
        if (strspn(line, " \t\r\n") == strlen(line)) break;
        if (n == cap) {
            cap *= 2;
            *prods = realloc(*prods, sizeof(int) * cap * nattr);
            *shares = realloc(*shares, sizeof(double) * cap);
        }
        for (a = 0; a < nattr; a++) {
            long v = strtol(p, &e, 10);
            if (e == p || v < 0 || v >= levels[a]) { fclose(f); return -1; }
            (*prods)[n * nattr + a] = (int)v;
            p = e;
        }
        s = strtod(p, &e);
        if (e == p) *allshares = 0;
        (*shares)[n] = s;
        n++;
    }
    fclose(f);
    if (n == 0) *allshares = 0;
    return n;
}

/* One respondent's shares s[0..n-1] of products with utilities u[0..n-1]. */
static void rule_shares(const double *u, int n, int ityp, double alpha, double *s)
{
    double sum = 0, mx = u[0];
    int i, nmax = 0;
    for (i = 1; i < n; i++) if (u[i] > mx) mx = u[i];
    for (i = 0; i < n; i++) {
        switch (ityp) {
        case 0: s[i] = (u[i] >= mx - 1e-9) ? 1 : 0; nmax += s[i] > 0; break;
        case 1: s[i] = u[i] > 0 ? u[i] : 0; break;
        case 2: s[i] = exp(u[i] - mx); break;
        default: s[i] = u[i] > 0 ? pow(u[i], alpha) : 0; break;
        }
        sum += s[i];
    }
    for (i = 0; i < n; i++) s[i] = sum > 0 ? s[i] / sum : 1.0 / n;
}

/* Weighted average shares (fractions) over respondents; util is np x n. */
static void scenario(const double *util, long np, int n, const float *w, int ityp, double alpha, double *avg)
{
    double s[512], wsum = 0;
    long r;
    int i;
    for (i = 0; i < n; i++) avg[i] = 0;
    for (r = 0; r < np; r++) {
        double wr = w ? w[r] : 1;
        rule_shares(util + r * n, n, ityp, alpha, s);
        for (i = 0; i < n; i++) avg[i] += wr * s[i];
        wsum += wr;
    }
    if (wsum == 0) {
        scenario(util, np, n, NULL, ityp, alpha, avg);
        return;
    }
    for (i = 0; i < n; i++) avg[i] /= wsum;
}

static double product_utility(const float *pw, const int *offs, int nattr, const int *prod)
{
    double u = 0;
    int a;
    for (a = 0; a < nattr; a++) u += pw[offs[a] + prod[a]];
    return u;
}

static double alpha_sse(const double *util, long np, int n, const float *w, double alpha, const double *actual)
{
    double avg[512], e = 0;
    int i;
    scenario(util, np, n, w, 3, alpha, avg);
    for (i = 0; i < n; i++) e += (avg[i] - actual[i]) * (avg[i] - actual[i]);
    return e;
}

void mktshr(int64_t *ierr, int64_t *ityp, int64_t *iprf, const char *new_file, const char *exist_file,
            const char *forinp, const char *part_worth, const char *out, float *pwgts, int64_t *np,
            float *pwmatrix, int64_t *nprt, int64_t *base_pot_pkg)
{
    int nattr, levels[MAXATTR], offs[MAXATTR + 1], a, i, nex, allsh, dummy;
    int *exist = NULL, *newp = NULL;
    double *shares = NULL, *nshares = NULL, *util, avg[512], alpha = 1;
    long nnew, r, k, p;
    FILE *f;
    (void)iprf; (void)part_worth; (void)base_pot_pkg;

    *ierr = read_spec(forinp, &nattr, levels);
    if (*ierr) return;
    for (a = 0, offs[0] = 0; a < nattr; a++) offs[a + 1] = offs[a] + levels[a];
    if (offs[nattr] != *nprt) { *ierr = 53; return; }

    r = read_products(exist_file, nattr, levels, &exist, &shares, &allsh);
    if (r < 1 || r > 510) { *ierr = 53; return; }
    nex = (int)r;
    nnew = read_products(new_file, nattr, levels, &newp, &nshares, &dummy);
    if (nnew < 0) { *ierr = 53; return; }

    /* Utilities: columns 0..nex-1 the existing products, column nex the new one. */
    util = malloc(sizeof(double) * (*np) * (nex + 1));
    for (r = 0; r < *np; r++)
        for (i = 0; i < nex; i++)
            util[r * nex + i] = product_utility(pwmatrix + r * (*nprt), offs, nattr, exist + i * nattr);

    if (*ityp == 3 && allsh) {
        /* Least-squares fit of the alpha rule to the actual shares: a log-spaced scan, then a
         * golden-section search around the best scanned value. */
        double best = 1, beste = alpha_sse(util, *np, nex, pwgts, 1, shares), lo, hi, x1, x2, e1, e2;
        const double g = 0.6180339887498949;
        for (k = -40; k <= 60; k++) {
            double t = pow(10, k / 40.0), e = alpha_sse(util, *np, nex, pwgts, t, shares);
            if (e < beste) { beste = e; best = t; }
        }
        lo = best / pow(10, 1 / 40.0); hi = best * pow(10, 1 / 40.0);
        x1 = hi - g * (hi - lo); x2 = lo + g * (hi - lo);
        e1 = alpha_sse(util, *np, nex, pwgts, x1, shares); e2 = alpha_sse(util, *np, nex, pwgts, x2, shares);
        for (k = 0; k < 60; k++) {
            if (e1 < e2) { hi = x2; x2 = x1; e2 = e1; x1 = hi - g * (hi - lo); e1 = alpha_sse(util, *np, nex, pwgts, x1, shares); }
            else { lo = x1; x1 = x2; e1 = e2; x2 = lo + g * (hi - lo); e2 = alpha_sse(util, *np, nex, pwgts, x2, shares); }
        }
        alpha = (lo + hi) / 2;
        if (alpha_sse(util, *np, nex, pwgts, alpha, shares) > beste) alpha = best;
    }

    f = fopen(out, "w");
    if (!f) { *ierr = 53; free(util); return; }
    if (nnew == 0) {
        scenario(util, *np, nex, pwgts, (int)*ityp, alpha, avg);
        fprintf(f, "0");
        for (i = 0; i < nex; i++) fprintf(f, " %.6f", 100 * avg[i]);
        fprintf(f, "\n");
    } else {
        double *u2 = malloc(sizeof(double) * (*np) * (nex + 1));
        for (p = 0; p < nnew; p++) {
            for (r = 0; r < *np; r++) {
                for (i = 0; i < nex; i++) u2[r * (nex + 1) + i] = util[r * nex + i];
                u2[r * (nex + 1) + nex] = product_utility(pwmatrix + r * (*nprt), offs, nattr, newp + p * nattr);
            }
            scenario(u2, *np, nex + 1, pwgts, (int)*ityp, alpha, avg);
            fprintf(f, "%.6f", 100 * avg[nex]);
            for (i = 0; i < nex; i++) fprintf(f, " %.6f", 100 * avg[i]);
            fprintf(f, "\n");
        }
        free(u2);
    }
    fclose(f);
    free(util); free(exist); free(shares); free(newp); free(nshares);
}
