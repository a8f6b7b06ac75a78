/* Stands in for mnlwrapper.dll's run_model, called by MNLAnalysis.RunAnalysis (Customer Choice Run
 * Analysis): the multinomial logit estimated by maximum likelihood (Newton-Raphson with step
 * halving), and for max_segments > 1 the latent-class logit with 1..max_segments segments by EM.
 *
 * Input: datafile as RunAnalysis writes it: a title line; "nRows V+1 A R ..." ; nRows lines
 *   " choice x1 .. xV" in the order respondent -> case -> alternative (alternative fastest); then
 *   "Choice", V variable names, A alternative names.  Cases C = nRows / (A R).
 *   constants = 2 adds A-1 alternative-specific constants (Const-k for alternative k; the last
 *   alternative is the baseline).  split_type = 1 holds out the last case of every respondent;
 *   otherwise percent_threshold > 0 holds out that share of respondents (the last ones).
 *   EM: max_it_e_step iterations, stopping when the log-likelihood changes less than ll_error or
 *   no parameter moves more than parameter_error; each M step is Newton-Raphson (at most
 *   max_it_m_step iterations) stopping when the gradient is below gr_error or the objective moves
 *   less than objective_func_error.
 * Output (arrays allocated by the caller, C order, every VB bound "0 To n" is n+1 slots):
 *   *user_segs = segments retained (max_segments: the solution the user asked for), *pred_size =
 *   respondents reported (the last ones of the file), *rec_segs = segments with the lowest BIC;
 *   var_avg[V+A+1][A+1] (variable v, alternative a: mean over all rows);
 *   coefficients[S+1][A+V+1][4] (segment, parameter: estimate, standard error, t);
 *   confusion[3][A+1][A+1] ([0] reported sample, [1] estimation, [2] hold-out; [.][pred][obs]);
 *   elasticities[S+1][V+1][A+1][A+1] (segment, variable, alternative i, alternative h:
 *   d ln P_i / d ln x_hv averaged over the estimation sample);
 *   estimation[3][A+S+1][R+1][C+1] ([0][k][i][j]: k < A choice probability of alternative k,
 *   k = A+s membership of segment s, respondent i of the reported sample, case j);
 *   criterion[S+1][4] (solution with k+1 segments: AIC, BIC, CAIC, log-likelihood).
 * lstfile gets a short listing of the retained solution, logfile the iteration log; summaryfile,
 * hwnd, hinst, inifile, external_viewer and classid are not needed.  Returns 0, or 1 when the data
 * file cannot be read or does not fit the counts. */
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <math.h>
#include <stdint.h>

#define MN_LINE 65536

typedef struct {
    int R, C, A, V, P, asc;
    double *x;          /* [R*C][A][V] */
    int *y;             /* chosen alternative per observation, -1 if none */
    char **vname, **aname;
} mn_data;

static unsigned long long mn_seed = 88172645463325252ULL;

static double mn_rand(void)
{
    mn_seed ^= mn_seed << 13; mn_seed ^= mn_seed >> 7; mn_seed ^= mn_seed << 17;
    return (double)(mn_seed >> 11) / 9007199254740992.0;
}

static char *mn_trim(char *s)
{
    size_t n;
    while (*s == ' ' || *s == '\t') s++;
    n = strlen(s);
    while (n > 0 && (s[n - 1] == '\r' || s[n - 1] == '\n' || s[n - 1] == ' ')) s[--n] = 0;
    return s;
}

static int mn_read(const char *fn, int V, int A, int asc, mn_data *d, FILE *lg)
{
    FILE *f = fopen(fn, "r");
    char *line = malloc(MN_LINE);
    int nrows, nv, na, R, a, v, o, i;
    if (!f) { fprintf(lg, "cannot open %s\n", fn); free(line); return 0; }
    if (!fgets(line, MN_LINE, f) || !fgets(line, MN_LINE, f) ||
        sscanf(line, "%d %d %d %d", &nrows, &nv, &na, &R) != 4) {
        fprintf(lg, "bad header\n"); fclose(f); free(line); return 0;
    }
    if (nv != V + 1 || na != A || R < 1 || nrows <= 0 || nrows % (A * R) != 0) {
        fprintf(lg, "counts do not fit: rows %d, columns %d (vars %d), alternatives %d (%d), respondents %d\n",
                nrows, nv, V, na, A, R);
        fclose(f); free(line); return 0;
    }
    d->R = R; d->A = A; d->V = V; d->C = nrows / (A * R); d->asc = asc;
    d->P = V + (asc ? A - 1 : 0);
    d->x = calloc((size_t)nrows * (V > 0 ? V : 1), sizeof(double));
    d->y = malloc(sizeof(int) * R * d->C);
    for (o = 0; o < R * d->C; o++) {
        d->y[o] = -1;
        for (a = 0; a < A; a++) {
            char *p, *q;
            double ch;
            if (!fgets(line, MN_LINE, f)) { fprintf(lg, "data ends at row %d\n", o * A + a); fclose(f); free(line); return 0; }
            p = line;
            ch = strtod(p, &q);
            if (q == p) { fprintf(lg, "bad row %d\n", o * A + a); fclose(f); free(line); return 0; }
            p = q;
            for (v = 0; v < V; v++) {
                d->x[((size_t)o * A + a) * V + v] = strtod(p, &q);
                p = q;
            }
            if (ch > 0.5) {
                if (d->y[o] >= 0) fprintf(lg, "observation %d: more than one choice, first kept\n", o + 1);
                else d->y[o] = a;
            }
        }
        if (d->y[o] < 0) fprintf(lg, "observation %d has no choice and is left out\n", o + 1);
    }
    d->vname = calloc(V + 1, sizeof(char *));
    d->aname = calloc(A + 1, sizeof(char *));
    if (fgets(line, MN_LINE, f)) {            /* "Choice" */
        for (i = 0; i < V; i++) d->vname[i] = strdup(fgets(line, MN_LINE, f) ? mn_trim(line) : "");
        for (i = 0; i < A; i++) d->aname[i] = strdup(fgets(line, MN_LINE, f) ? mn_trim(line) : "");
    }
    for (i = 0; i < V; i++) if (!d->vname[i]) d->vname[i] = strdup("");
    for (i = 0; i < A; i++) if (!d->aname[i]) d->aname[i] = strdup("");
    fclose(f);
    free(line);
    return 1;
}

/* design value of parameter p for alternative a of observation o */
static double mn_z(const mn_data *d, int o, int a, int p)
{
    if (p < d->V) return d->x[((size_t)o * d->A + a) * d->V + p];
    return (a == p - d->V) ? 1.0 : 0.0;
}

static void mn_probs(const mn_data *d, const double *b, int o, double *pr)
{
    int a, p;
    double mx = -1e300, s = 0;
    for (a = 0; a < d->A; a++) {
        double u = 0;
        for (p = 0; p < d->P; p++) u += b[p] * mn_z(d, o, a, p);
        pr[a] = u;
        if (u > mx) mx = u;
    }
    for (a = 0; a < d->A; a++) { pr[a] = exp(pr[a] - mx); s += pr[a]; }
    for (a = 0; a < d->A; a++) pr[a] /= s;
}

static double mn_lp(const mn_data *d, const double *b, int o, double *pr)
{
    double q;
    mn_probs(d, b, o, pr);
    q = pr[d->y[o]];
    return log(q > 1e-300 ? q : 1e-300);
}

/* weighted log-likelihood, gradient g[P] and information H[P*P] over the observations with w > 0 */
static double mn_derivs(const mn_data *d, const double *b, const double *w, double *g, double *H, double *pr)
{
    int o, a, p, q, P = d->P, A = d->A;
    double ll = 0, *zb = malloc(sizeof(double) * (P + 1));
    if (g) memset(g, 0, sizeof(double) * P);
    if (H) memset(H, 0, sizeof(double) * P * P);
    for (o = 0; o < d->R * d->C; o++) {
        if (w[o] <= 0 || d->y[o] < 0) continue;
        ll += w[o] * mn_lp(d, b, o, pr);
        if (!g) continue;
        for (p = 0; p < P; p++) {
            zb[p] = 0;
            for (a = 0; a < A; a++) zb[p] += pr[a] * mn_z(d, o, a, p);
            g[p] += w[o] * (mn_z(d, o, d->y[o], p) - zb[p]);
        }
        for (a = 0; a < A; a++)
            for (p = 0; p < P; p++) {
                double dp = mn_z(d, o, a, p) - zb[p];
                if (dp == 0) continue;
                for (q = 0; q < P; q++) H[p * P + q] += w[o] * pr[a] * dp * (mn_z(d, o, a, q) - zb[q]);
            }
    }
    free(zb);
    return ll;
}

/* Cholesky of M + ridge*I into L; 0 if not positive definite */
static int mn_chol(const double *M, int n, double ridge, double *L)
{
    int i, j, k;
    for (i = 0; i < n; i++)
        for (j = 0; j <= i; j++) {
            double s = M[i * n + j] + (i == j ? ridge : 0);
            for (k = 0; k < j; k++) s -= L[i * n + k] * L[j * n + k];
            if (i == j) {
                if (s <= 1e-14 * (fabs(M[i * n + i]) + 1e-300)) return 0;
                L[i * n + i] = sqrt(s);
            } else L[i * n + j] = s / L[j * n + j];
        }
    return 1;
}

/* factor M (adding a growing ridge when singular); returns the ridge used */
static double mn_factor(const double *M, int n, double *L)
{
    double tr = 0, ridge = 0;
    int i;
    for (i = 0; i < n; i++) tr += fabs(M[i * n + i]);
    tr = tr / (n > 0 ? n : 1) + 1e-12;
    while (!mn_chol(M, n, ridge, L)) ridge = ridge > 0 ? ridge * 10 : tr * 1e-10;
    return ridge;
}

static void mn_solve(const double *L, int n, const double *g, double *x)
{
    int i, k;
    for (i = 0; i < n; i++) {
        double s = g[i];
        for (k = 0; k < i; k++) s -= L[i * n + k] * x[k];
        x[i] = s / L[i * n + i];
    }
    for (i = n - 1; i >= 0; i--) {
        double s = x[i];
        for (k = i + 1; k < n; k++) s -= L[k * n + i] * x[k];
        x[i] = s / L[i * n + i];
    }
}

/* Newton-Raphson on the weighted likelihood; b holds the start and the result */
static double mn_newton(const mn_data *d, const double *w, double *b, int maxit, double gtol, double otol, double ptol)
{
    int P = d->P, it, p;
    double *g = malloc(sizeof(double) * (P + 1)), *H = malloc(sizeof(double) * (P * P + 1));
    double *L = malloc(sizeof(double) * (P * P + 1)), *st = malloc(sizeof(double) * (P + 1));
    double *bn = malloc(sizeof(double) * (P + 1)), *pr = malloc(sizeof(double) * d->A);
    double ll = mn_derivs(d, b, w, g, H, pr);
    for (it = 0; it < maxit && P > 0; it++) {
        double gmax = 0, smax = 0, lln = 0, t = 1;
        for (p = 0; p < P; p++) if (fabs(g[p]) > gmax) gmax = fabs(g[p]);
        if (gmax < gtol) break;
        mn_factor(H, P, L);
        mn_solve(L, P, g, st);
        for (;;) {
            for (p = 0; p < P; p++) bn[p] = b[p] + t * st[p];
            lln = mn_derivs(d, bn, w, NULL, NULL, pr);
            if (lln >= ll - 1e-12 || t < 1e-6) break;
            t /= 2;
        }
        if (lln < ll - 1e-12) break;
        for (p = 0; p < P; p++) { if (fabs(t * st[p]) > smax) smax = fabs(t * st[p]); b[p] = bn[p]; }
        if (lln - ll < otol && smax < ptol) { ll = mn_derivs(d, b, w, g, H, pr); break; }
        ll = mn_derivs(d, b, w, g, H, pr);
    }
    free(g); free(H); free(L); free(st); free(bn); free(pr);
    return ll;
}

/* standard errors from the inverse of the weighted information at b */
static void mn_stderr(const mn_data *d, const double *w, const double *b, double *se)
{
    int P = d->P, p, q;
    double *H = malloc(sizeof(double) * (P * P + 1)), *L = malloc(sizeof(double) * (P * P + 1));
    double *e = malloc(sizeof(double) * (P + 1)), *c = malloc(sizeof(double) * (P + 1));
    double *pr = malloc(sizeof(double) * d->A), *g = malloc(sizeof(double) * (P + 1));
    mn_derivs(d, b, w, g, H, pr);
    mn_factor(H, P, L);
    for (p = 0; p < P; p++) {
        for (q = 0; q < P; q++) e[q] = (p == q);
        mn_solve(L, P, e, c);
        se[p] = sqrt(c[p] > 0 ? c[p] : 0);
    }
    free(H); free(L); free(e); free(c); free(pr); free(g);
}

typedef struct {
    int S;
    double ll, *pi, *beta, *tau;    /* pi[S], beta[S][P], tau[R][S] (estimation respondents) */
} mn_sol;

/* posterior memberships of respondent r over the observations where use[o] is set; returns log f */
static double mn_post(const mn_data *d, const mn_sol *m, int r, const char *use, double *tau, double *pr)
{
    int s, j, S = m->S;
    double mx = -1e300, sum = 0;
    for (s = 0; s < S; s++) {
        double l = log(m->pi[s] > 1e-300 ? m->pi[s] : 1e-300);
        for (j = 0; j < d->C; j++) {
            int o = r * d->C + j;
            if (use[o] && d->y[o] >= 0) l += mn_lp(d, m->beta + (size_t)s * d->P, o, pr);
        }
        tau[s] = l;
        if (l > mx) mx = l;
    }
    for (s = 0; s < S; s++) { tau[s] = exp(tau[s] - mx); sum += tau[s]; }
    for (s = 0; s < S; s++) tau[s] /= sum;
    return mx + log(sum);
}

static void mn_em(const mn_data *d, const char *use, const char *resp, int S, const double *b1,
                  int maxe, int maxm, double lltol, double gtol, double ptol, double otol,
                  mn_sol *m, FILE *lg)
{
    int R = d->R, C = d->C, P = d->P, r, s, j, p, it, nres = 0;
    double *w = malloc(sizeof(double) * R * C), *pr = malloc(sizeof(double) * d->A);
    double *bold = malloc(sizeof(double) * (S * P + 1)), llold = -1e300;
    m->S = S;
    m->pi = malloc(sizeof(double) * S);
    m->beta = malloc(sizeof(double) * (S * P + 1));
    m->tau = calloc((size_t)R * S, sizeof(double));
    for (r = 0; r < R; r++) if (resp[r]) nres++;
    for (s = 0; s < S; s++) for (p = 0; p < P; p++) m->beta[s * P + p] = b1[p];
    /* random start: soft memberships */
    for (r = 0; r < R; r++) {
        double sum = 0;
        if (!resp[r]) continue;
        for (s = 0; s < S; s++) { double u = mn_rand(); m->tau[r * S + s] = u * u * u + 1e-3; sum += m->tau[r * S + s]; }
        for (s = 0; s < S; s++) m->tau[r * S + s] /= sum;
    }
    m->ll = -1e300;
    for (it = 0; it < (maxe > 0 ? maxe : 1); it++) {
        double ll = 0, dmax = 0;
        memcpy(bold, m->beta, sizeof(double) * S * P);
        for (s = 0; s < S; s++) {         /* M step */
            double n = 0;
            for (r = 0; r < R; r++) {
                for (j = 0; j < C; j++) w[r * C + j] = (resp[r] && use[r * C + j]) ? m->tau[r * S + s] : 0;
                if (resp[r]) n += m->tau[r * S + s];
            }
            m->pi[s] = n / (nres > 0 ? nres : 1);
            mn_newton(d, w, m->beta + (size_t)s * P, maxm, gtol, otol, ptol);
        }
        for (r = 0; r < R; r++)           /* E step */
            if (resp[r]) ll += mn_post(d, m, r, use, m->tau + (size_t)r * S, pr);
        for (p = 0; p < S * P; p++) if (fabs(m->beta[p] - bold[p]) > dmax) dmax = fabs(m->beta[p] - bold[p]);
        m->ll = ll;
        fprintf(lg, "  %d segment(s), EM iteration %d: log-likelihood %.6f\n", S, it + 1, ll);
        if (fabs(ll - llold) < lltol || dmax < ptol) break;
        llold = ll;
    }
    free(w); free(pr); free(bold);
}

static void mn_free(mn_sol *m)
{
    free(m->pi); free(m->beta); free(m->tau);
    m->pi = m->beta = m->tau = NULL;
}

int64_t run_model(int vars, int alts, const char *lstfile, const char *logfile, const char *datafile,
                  const char *summaryfile, int hwnd, int hinst, int max_segments, int percent_threshold,
                  int max_it_e_step, int max_it_m_step, double ll_error, double gr_error,
                  double parameter_error, double objective_func_error, int split_type, int constants,
                  const char *inifile, const char *external_viewer, const char *classid,
                  int *user_segs, int *pred_size, int *rec_segs, double *var_avg, double *coefficients,
                  int *confusion, double *elasticities, double *estimation, double *criterion)
{
    static int calls = 0;
    mn_data d;
    mn_sol *sols;
    FILE *lg = logfile && *logfile ? fopen(logfile, "w") : NULL, *lst;
    int S = max_segments < 1 ? 1 : max_segments, V = vars, A = alts, R, C, P, N, r, j, a, v, s, h, k, o;
    int H = 0, npred, first, best = 0, start;
    char *use, *resp;
    double *w, *pr, *b1, *tau, *se, bic = 1e300;
    (void)summaryfile; (void)hwnd; (void)hinst; (void)inifile; (void)external_viewer; (void)classid;

    if (!lg) lg = fopen("/dev/null", "w");
    mn_seed = 88172645463325252ULL + 7919ULL * (unsigned long long)(++calls);
    *user_segs = 0; *pred_size = 0; *rec_segs = 0;
    memset(&d, 0, sizeof d);
    if (A < 2 || V < 0 || !mn_read(datafile, V, A, constants == 2, &d, lg)) { fclose(lg); return 1; }
    R = d.R; C = d.C; P = d.P; N = R * C;

    /* samples: use[o] = observation in the estimation sample, resp[r] = respondent estimated */
    use = malloc(N); resp = malloc(R);
    memset(use, 1, N); memset(resp, 1, R);
    if (split_type == 1 && C > 1) {
        for (r = 0; r < R; r++) use[r * C + C - 1] = 0;
        npred = R;
    } else if (percent_threshold > 0 && R > 1) {
        H = (int)floor(R * percent_threshold / 100.0 + 0.5);
        if (H < 1) H = 1;
        if (H > R - 1) H = R - 1;
        for (r = R - H; r < R; r++) { resp[r] = 0; for (j = 0; j < C; j++) use[r * C + j] = 0; }
        npred = H;
    } else npred = R;
    fprintf(lg, "%d respondents, %d cases, %d alternatives, %d variables, %d parameters; %d reported\n",
            R, C, A, V, P, npred);

    /* variable averages over all rows */
    for (v = 0; v < V; v++)
        for (a = 0; a < A; a++) {
            double sum = 0;
            for (o = 0; o < N; o++) sum += d.x[((size_t)o * A + a) * V + v];
            var_avg[v * (A + 1) + a] = sum / N;
        }

    /* one segment: Newton-Raphson; then 2..S segments by EM (best of three starts) */
    w = malloc(sizeof(double) * N); pr = malloc(sizeof(double) * A);
    b1 = calloc(P + 1, sizeof(double)); se = malloc(sizeof(double) * (P + 1));
    tau = malloc(sizeof(double) * (S + 1));
    for (o = 0; o < N; o++) w[o] = use[o];
    sols = calloc(S, sizeof(mn_sol));
    sols[0].S = 1;
    sols[0].pi = malloc(sizeof(double)); sols[0].pi[0] = 1;
    sols[0].ll = mn_newton(&d, w, b1, max_it_m_step > 0 ? max_it_m_step : 1, gr_error, objective_func_error, parameter_error);
    sols[0].beta = malloc(sizeof(double) * (P + 1)); memcpy(sols[0].beta, b1, sizeof(double) * P);
    sols[0].tau = malloc(sizeof(double) * R); for (r = 0; r < R; r++) sols[0].tau[r] = 1;
    fprintf(lg, "  1 segment: log-likelihood %.6f\n", sols[0].ll);
    for (s = 2; s <= S; s++) {
        for (start = 0; start < 3; start++) {
            mn_sol m;
            mn_em(&d, use, resp, s, b1, max_it_e_step, max_it_m_step > 0 ? max_it_m_step : 1,
                  ll_error, gr_error, parameter_error, objective_func_error, &m, lg);
            if (start == 0 || m.ll > sols[s - 1].ll) { if (start) mn_free(&sols[s - 1]); sols[s - 1] = m; }
            else mn_free(&m);
        }
    }

    /* criteria; the lowest BIC is suggested */
    {
        int nres = 0;
        for (r = 0; r < R; r++) nres += resp[r];
        for (s = 1; s <= S; s++) {
            double np = s * P + (s - 1), ll = sols[s - 1].ll, lnn = log(nres > 1 ? nres : 2);
            criterion[(s - 1) * 4 + 0] = -2 * ll + 2 * np;
            criterion[(s - 1) * 4 + 1] = -2 * ll + np * lnn;
            criterion[(s - 1) * 4 + 2] = -2 * ll + np * (lnn + 1);
            criterion[(s - 1) * 4 + 3] = ll;
            if (criterion[(s - 1) * 4 + 1] < bic) { bic = criterion[(s - 1) * 4 + 1]; best = s; }
        }
    }

    /* the retained solution, segments ordered by size */
    {
        mn_sol *m = &sols[S - 1];
        int *ord = malloc(sizeof(int) * S), t;
        double *ps = malloc(sizeof(double) * (A + 1));
        for (s = 0; s < S; s++) ord[s] = s;
        for (s = 0; s < S; s++)
            for (t = s + 1; t < S; t++)
                if (m->pi[ord[t]] > m->pi[ord[s]]) { int q = ord[s]; ord[s] = ord[t]; ord[t] = q; }

        lst = lstfile && *lstfile ? fopen(lstfile, "w") : NULL;
        if (lst) fprintf(lst, "Choice model: %d segment(s) retained, %d suggested (lowest BIC)\n", S, best);
        for (s = 0; s < S; s++) {
            int so = ord[s];
            const double *b = m->beta + (size_t)so * P;
            double ew;
            for (o = 0; o < N; o++) w[o] = use[o] ? (S == 1 ? 1 : m->tau[(o / C) * S + so]) * resp[o / C] : 0;
            mn_stderr(&d, w, b, se);
            if (lst) fprintf(lst, "Segment %d (size %.4f)\n", s + 1, m->pi[so]);
            for (k = 0; k < P; k++) {
                double *c = coefficients + ((size_t)s * (A + V + 1) + k) * 4;
                c[0] = b[k]; c[1] = se[k]; c[2] = se[k] > 0 ? b[k] / se[k] : 0;
                if (lst) fprintf(lst, "  %-20s %12.6f %12.6f\n", k < V ? d.vname[k] : d.aname[k - V], c[0], c[1]);
            }
            /* elasticities averaged over the estimation sample (membership-weighted) */
            ew = 0;
            for (o = 0; o < N; o++) {
                if (w[o] <= 0) continue;
                ew += w[o];
                mn_probs(&d, b, o, pr);
                for (v = 0; v < V; v++)
                    for (a = 0; a < A; a++)
                        for (h = 0; h < A; h++) {
                            double xh = d.x[((size_t)o * A + h) * V + v];
                            elasticities[(((size_t)s * (V + 1) + v) * (A + 1) + a) * (A + 1) + h] +=
                                w[o] * b[v] * xh * ((a == h ? 1.0 : 0.0) - pr[h]);
                        }
            }
            if (ew > 0)
                for (v = 0; v < V; v++)
                    for (a = 0; a < A; a++)
                        for (h = 0; h < A; h++)
                            elasticities[(((size_t)s * (V + 1) + v) * (A + 1) + a) * (A + 1) + h] /= ew;
        }

        /* reported respondents: probabilities, memberships, confusion */
        first = R - npred;
        for (r = first; r < R; r++) {
            int i = r - first;
            if (S == 1) tau[0] = 1;
            else if (resp[r]) for (s = 0; s < S; s++) tau[s] = m->tau[r * S + s];
            else {                           /* held out: membership from its own choices */
                char *all = malloc(N);
                memset(all, 1, N);
                mn_post(&d, m, r, all, tau, pr);
                free(all);
            }
            for (j = 0; j < C; j++) {
                int pred = 0, obsd;
                o = r * C + j;
                for (a = 0; a < A; a++) ps[a] = 0;
                for (s = 0; s < S; s++) {
                    double wt = resp[r] ? tau[s] : m->pi[s];   /* hold-outs are predicted from the segment sizes */
                    mn_probs(&d, m->beta + (size_t)s * P, o, pr);
                    for (a = 0; a < A; a++) ps[a] += wt * pr[a];
                }
                for (a = 0; a < A; a++) {
                    estimation[(((size_t)a) * (R + 1) + i) * (C + 1) + j] = ps[a];
                    if (ps[a] > ps[pred]) pred = a;
                }
                for (s = 0; s < S; s++)
                    estimation[(((size_t)(A + s)) * (R + 1) + i) * (C + 1) + j] = tau[ord[s]];
                obsd = d.y[o];
                if (obsd < 0) continue;
                if (split_type == 1 && C > 1 && j != C - 1) continue;
                confusion[(0 * (A + 1) + pred) * (A + 1) + obsd] += 1;
                confusion[((use[o] ? 1 : 2) * (A + 1) + pred) * (A + 1) + obsd] += 1;
            }
        }
        if (lst) fclose(lst);
        free(ord); free(ps);
    }

    *user_segs = S;
    *pred_size = npred;
    *rec_segs = best;
    fprintf(lg, "retained %d, suggested %d\n", S, best);
    fclose(lg);
    for (s = 0; s < S; s++) mn_free(&sols[s]);
    free(sols); free(use); free(resp); free(w); free(pr); free(b1); free(se); free(tau);
    for (v = 0; v < V; v++) free(d.vname[v]);
    for (a = 0; a < A; a++) free(d.aname[a]);
    free(d.vname); free(d.aname); free(d.x); free(d.y);
    return 0;
}
