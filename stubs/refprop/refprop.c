/* Stand-in for REFPROP, built as the native library REFPRP64.DLL that modREFPROP.vb declares.
 * It holds only the 18 routines clsRefrigProps calls, in their argument order and in REFPROP's
 * units: T in K, P in kPa, density in mol/L, h and e in J/mol, s, cv and cp in J/(mol K), w in m/s,
 * molar mass in g/mol. Every property comes from one plain model: the Peng-Robinson equation of
 * state for each component, van der Waals one-fluid mixing with kij = 0, and the ideal-gas heat
 * capacities of fluids.h. The reference state is ASHRAE's (h = 0, s = 0 for the saturated liquid
 * at -40 C) for whatever composition is asked. herr is never written. */
#include <ctype.h>
#include <math.h>
#include <string.h>
#include "fluids.h"

#define RG 8.314462618
#define NMAX 20
#define S2 1.4142135623730951
#define T0 298.15
#define P0 101325.0
#define TOL 1e-7
#define COUNT(a) (int)(sizeof(a) / sizeof((a)[0]))

static int ncomp = 0, cid[NMAX];
static int refok = 0;
static double refz[NMAX], href, sref;

typedef struct { double t, p, d, dl, dv, q, e, h, s, cv, cp, w, hjt, x[NMAX], y[NMAX]; } st_t;
typedef struct { double q[NMAX], dq[NMAX], d2q[NMAX], b[NMAX]; } cpar_t;
typedef struct { double a, da, d2a, b, Q; } mix_t;

/* Component parameters at T. With kij = 0 the mixture a is (sum x_i sqrt(a_i))^2, and sqrt(a_i)
 * is linear in sqrt(T), which gives its derivatives directly. */
static void comppar(double T, cpar_t *c) {
    for (int i = 0; i < ncomp; i++) {
        const comp_t *f = &comps[cid[i]];
        double sa = sqrt(0.45724 * RG * RG * f->tc * f->tc / (f->pc * 1000));
        double k = 0.37464 + 1.54226 * f->acf - 0.26992 * f->acf * f->acf, r = sqrt(T / f->tc);
        c->q[i] = sa * (1 + k * (1 - r));
        c->dq[i] = -sa * k * r / (2 * T);
        c->d2q[i] = sa * k * r / (4 * T * T);
        c->b[i] = 0.07780 * RG * f->tc / (f->pc * 1000);
    }
}

static void mixpar(const cpar_t *c, const double *x, mix_t *m) {
    double Q = 0, dQ = 0, d2Q = 0, b = 0;
    for (int i = 0; i < ncomp; i++) {
        Q += x[i] * c->q[i]; dQ += x[i] * c->dq[i]; d2Q += x[i] * c->d2q[i]; b += x[i] * c->b[i];
    }
    m->Q = Q; m->b = b; m->a = Q * Q; m->da = 2 * Q * dQ; m->d2a = 2 * (dQ * dQ + Q * d2Q);
}

/* Roots Z > B of the Peng-Robinson cubic, ascending. */
static int cubic(double A, double B, double *z) {
    double c2 = -(1 - B), c1 = A - 3 * B * B - 2 * B, c0 = -(A * B - B * B - B * B * B);
    double p = c1 - c2 * c2 / 3, q = 2 * c2 * c2 * c2 / 27 - c2 * c1 / 3 + c0;
    double disc = q * q / 4 + p * p * p / 27, r[3];
    int n = 0, m = 0;
    if (disc > 0) {
        r[n++] = cbrt(-q / 2 + sqrt(disc)) + cbrt(-q / 2 - sqrt(disc)) - c2 / 3;
    } else {
        double mm = 2 * sqrt(-p / 3), th = acos(fmax(-1, fmin(1, 3 * q / (p * mm)))) / 3;
        for (int k = 0; k < 3; k++) r[n++] = mm * cos(th - 2 * M_PI * k / 3) - c2 / 3;
    }
    for (int k = 0; k < n; k++) {
        double Z = r[k];
        for (int it = 0; it < 3; it++) {
            double f = ((Z + c2) * Z + c1) * Z + c0, df = (3 * Z + 2 * c2) * Z + c1;
            if (df != 0) Z -= f / df;
        }
        if (Z > B) z[m++] = Z;
    }
    for (int i = 1; i < m; i++)
        for (int j = i; j > 0 && z[j] < z[j - 1]; j--) { double t = z[j]; z[j] = z[j - 1]; z[j - 1] = t; }
    return m;
}

static double gres(double Z, double A, double B) {
    return Z - 1 - log(Z - B) - A / (2 * S2 * B) * log((Z + (1 + S2) * B) / (Z + (1 - S2) * B));
}

/* kph 1: liquid (smallest) root, 2: vapour (largest), 0: the root of lower Gibbs energy. */
static double zroot(double A, double B, int kph) {
    double z[3];
    int n = cubic(A, B, z);
    if (n == 0) return B * 1.0001;
    if (kph == 1) return z[0];
    if (kph == 2 || n == 1) return z[n - 1];
    return gres(z[0], A, B) < gres(z[n - 1], A, B) ? z[0] : z[n - 1];
}

static double zphase(double T, double Pa, const cpar_t *c, const double *x, int kph, mix_t *m) {
    mixpar(c, x, m);
    return zroot(m->a * Pa / (RG * RG * T * T), m->b * Pa / (RG * T), kph);
}

static double lnphi(double T, double Pa, const cpar_t *c, const double *x, int kph, double *lnf) {
    mix_t m;
    double Z = zphase(T, Pa, c, x, kph, &m);
    double A = m.a * Pa / (RG * RG * T * T), B = m.b * Pa / (RG * T);
    double L = log((Z + (1 + S2) * B) / (Z + (1 - S2) * B));
    for (int i = 0; i < ncomp; i++)
        lnf[i] = c->b[i] / m.b * (Z - 1) - log(Z - B) - A / (2 * S2 * B) * (2 * c->q[i] / m.Q - c->b[i] / m.b) * L;
    return Z;
}

/* All properties at T and molar volume V (m3/mol), before the reference-state shift. */
static void tvprops(double T, double V, const double *x, st_t *o) {
    cpar_t c;
    mix_t m;
    comppar(T, &c);
    mixpar(&c, x, &m);
    double b = m.b, den = V * V + 2 * b * V - b * b, k = 1 / (2 * S2 * b);
    double P = RG * T / (V - b) - m.a / den, L = log((V + (1 + S2) * b) / (V + (1 - S2) * b));
    double hig = 0, sig = 0, cp0 = 0, wm = 0;
    for (int i = 0; i < ncomp; i++) {
        const comp_t *f = &comps[cid[i]];
        hig += x[i] * (f->c0 * (T - T0) + f->c1 / 2 * (T * T - T0 * T0));
        sig += x[i] * (f->c0 * log(T / T0) + f->c1 * (T - T0));
        cp0 += x[i] * (f->c0 + f->c1 * T);
        wm += x[i] * f->wm;
        if (x[i] > 0) sig -= RG * x[i] * log(x[i]);
    }
    double dpdt = RG / (V - b) - m.da / den, dpdv = -RG * T / ((V - b) * (V - b)) + 2 * m.a * (V + b) / (den * den);
    o->t = T; o->p = P / 1000; o->d = 1 / (V * 1000);
    o->e = hig - RG * T + (T * m.da - m.a) * k * L;
    o->h = o->e + P * V;
    o->s = sig - RG * log(RG * T / (V * P0)) + RG * log((V - b) / V) + m.da * k * L;
    o->cv = cp0 - RG + T * m.d2a * k * L;
    o->cp = o->cv - T * dpdt * dpdt / dpdv;
    o->w = sqrt(fmax(0, -V * V * o->cp / o->cv * dpdv / (wm / 1000)));
    o->hjt = (-T * dpdt / dpdv - V) / o->cp * 1000;
}

/* One phase at T, P (kPa): the root kph picks, with x = y = composition. */
static void single(double T, double P, const double *x, int kph, st_t *o) {
    cpar_t c;
    mix_t m;
    comppar(T, &c);
    double Z = zphase(T, P * 1000, &c, x, kph, &m);
    tvprops(T, Z * RG * T / (P * 1000), x, o);
    o->p = P; o->dl = o->dv = o->d;
    o->q = (kph == 1 || (kph == 0 && Z * RG * T / (P * 1000) < 3.95 * m.b)) ? -998 : 998;
    memcpy(o->x, x, sizeof(double) * ncomp);
    memcpy(o->y, x, sizeof(double) * ncomp);
}

/* Two phases L and V at molar vapour fraction beta. */
static void mix2(const st_t *L, const st_t *V, double beta, st_t *o) {
    o->t = L->t; o->q = beta; o->dl = L->d; o->dv = V->d;
    o->d = 1 / (beta / V->d + (1 - beta) / L->d);
#define MIX(f) o->f = beta * V->f + (1 - beta) * L->f
    MIX(p); MIX(e); MIX(h); MIX(s); MIX(cv); MIX(cp); MIX(w); MIX(hjt);
    memcpy(o->x, L->x, sizeof(double) * ncomp);
    memcpy(o->y, V->y, sizeof(double) * ncomp);
}

static double wilson(int i, double T) {
    const comp_t *f = &comps[cid[i]];
    return f->pc * exp(5.373 * (1 + f->acf) * (1 - f->tc / T));
}

/* Saturation at T. kph 1: bubble point, liquid x = z and incipient vapour y; kph 2: dew point,
 * vapour y = z and incipient liquid x. Returns 1 on success. */
static int satt(double T, const double *z, int kph, st_t *o) {
    cpar_t c;
    mix_t m;
    double x[NMAX], y[NMAX], lnl[NMAX], lnv[NMAX], P = 0, tmax = 0, S = 0, Zl = 0, Zv = 0;
    for (int i = 0; i < ncomp; i++) {
        if (z[i] > 0 && comps[cid[i]].tc > tmax) tmax = comps[cid[i]].tc;
        P += kph == 1 ? z[i] * wilson(i, T) : z[i] / wilson(i, T);
    }
    if (T >= tmax || T <= 0) return 0;
    if (kph != 1) P = 1 / P;
    for (int i = 0; i < ncomp; i++) {
        x[i] = kph == 1 ? z[i] : z[i] * P / wilson(i, T);
        y[i] = kph == 1 ? z[i] * wilson(i, T) / P : z[i];
    }
    comppar(T, &c);
    int it;
    for (it = 0; it < 1000; it++) {
        double Pa = P * 1000;
        Zl = lnphi(T, Pa, &c, x, 1, lnl);
        Zv = lnphi(T, Pa, &c, y, 2, lnv);
        if (Zv - Zl < 1e-9) {
            /* One root only: move P toward the region where both phases exist. */
            zphase(T, Pa, &c, z, 1, &m);
            P *= Zl * RG * T / Pa < 3.95 * m.b ? 0.8 : 1.25;
            continue;
        }
        double sx = 0, sy = 0;
        for (int i = 0; i < ncomp; i++) {
            double K = exp(lnl[i] - lnv[i]);
            if (kph == 1) { y[i] = K * x[i]; sy += y[i]; } else { x[i] = y[i] / K; sx += x[i]; }
        }
        S = kph == 1 ? sy : sx;
        for (int i = 0; i < ncomp; i++) { if (kph == 1) y[i] /= S; else x[i] /= S; }
        double step = log(S) / fmax(Zv - Zl, 0.05);
        if (step > 0.5) step = 0.5;
        if (step < -0.5) step = -0.5;
        P *= exp(kph == 1 ? step : -step);
        if (fabs(log(S)) < 1e-13) break;
    }
    double dxy = 0;
    for (int i = 0; i < ncomp; i++) dxy += fabs(x[i] - y[i]);
    if (it >= 1000 || Zv - Zl < 1e-4 || (ncomp > 1 && dxy < 1e-6)) return 0;
    o->t = T; o->p = P;
    o->dl = P * 1000 / (Zl * RG * T) / 1000;
    o->dv = P * 1000 / (Zv * RG * T) / 1000;
    memcpy(o->x, x, sizeof(double) * ncomp);
    memcpy(o->y, y, sizeof(double) * ncomp);
    return 1;
}

/* Saturation at P: the T whose bubble (kph 1) or dew (kph 2) pressure is P. */
static int satp(double P, const double *z, int kph, st_t *o) {
    double lo = 20, hi = 2000, slope = 0, u, g, u1 = 0, g1 = 1;
    int have = 0;
    if (ncomp == 1 && P >= comps[cid[0]].pc) return 0;
    for (int it = 0; it < 100; it++) {
        double T = (lo + hi) / 2, f = 0;
        for (int i = 0; i < ncomp; i++) f += kph == 1 ? z[i] * wilson(i, T) : z[i] / wilson(i, T);
        if ((kph == 1 ? f / P : 1 / (f * P)) > 1) hi = T; else lo = T;
    }
    for (int i = 0; i < ncomp; i++) {
        const comp_t *f = &comps[cid[i]];
        slope -= z[i] * 5.373 * (1 + f->acf) * f->tc;
    }
    u = 2 / (lo + hi);
    for (int it = 0, fails = 0; it < 100; it++) {
        if (!satt(1 / u, z, kph, o)) {
            if (++fails > 40) return 0;
            u = have ? (u + u1) / 2 : u * 1.02;
            continue;
        }
        g = log(o->p / P);
        if (fabs(g) < 1e-12) return 1;
        if (have && u != u1 && (g - g1) / (u - u1) < 0) slope = (g - g1) / (u - u1);
        u1 = u; g1 = g; have = 1;
        u -= g / slope;
    }
    return have && fabs(g1) < 1e-8 && satt(1 / u1, z, kph, o);
}

/* T-P flash of the feed z: one phase outside the saturation pressures of T, an isothermal split
 * between them. A state at its own dew (bubble) pressure is saturated vapour (liquid). */
static void tpflash(double T, double P, const double *z, st_t *o) {
    st_t b, dw, L, V;
    cpar_t c;
    double K[NMAX], lnl[NMAX], lnv[NMAX], x[NMAX], y[NMAX], beta = 0.5;
    if (!satt(T, z, 1, &b) || !satt(T, z, 2, &dw)) { single(T, P, z, 0, o); return; }
    if (P <= dw.p * (1 + TOL)) { single(T, P, z, 2, o); if (P >= dw.p * (1 - TOL)) o->q = 1; return; }
    if (P >= b.p * (1 - TOL)) { single(T, P, z, 1, o); if (P <= b.p * (1 + TOL)) o->q = 0; return; }
    comppar(T, &c);
    for (int i = 0; i < ncomp; i++) K[i] = wilson(i, T) / P;
    for (int it = 0; it < 500; it++) {
        double lo = 0, hi = 1, err = 0, sx = 0, sy = 0;
        for (int k = 0; k < 100; k++) {
            double f = 0;
            beta = (lo + hi) / 2;
            for (int i = 0; i < ncomp; i++) f += z[i] * (K[i] - 1) / (1 + beta * (K[i] - 1));
            if (f > 0) lo = beta; else hi = beta;
        }
        for (int i = 0; i < ncomp; i++) {
            x[i] = z[i] / (1 + beta * (K[i] - 1)); y[i] = K[i] * x[i]; sx += x[i]; sy += y[i];
        }
        for (int i = 0; i < ncomp; i++) { x[i] /= sx; y[i] /= sy; }
        lnphi(T, P * 1000, &c, x, 1, lnl);
        lnphi(T, P * 1000, &c, y, 2, lnv);
        for (int i = 0; i < ncomp; i++) {
            double lk = lnl[i] - lnv[i];
            err += fabs(lk - log(K[i]));
            K[i] = exp(lk);
        }
        if (err < 1e-11) break;
    }
    single(T, P, x, 1, &L);
    single(T, P, y, 2, &V);
    mix2(&L, &V, beta, o);
}

/* Root finding (Illinois) over T at fixed P, or over ln P at fixed T, for a target h or s. */
typedef struct { double fixed, val; const double *z; int which, kph, overp; } ctx_t;

static double fval(const ctx_t *c, double u, st_t *o) {
    double T = c->overp ? c->fixed : u, P = c->overp ? exp(u) : c->fixed;
    if (c->kph < 0) tpflash(T, P, c->z, o); else single(T, P, c->z, c->kph, o);
    return (c->which ? o->s : o->h) - c->val;
}

static int solve(const ctx_t *c, double a, double b, st_t *o) {
    double fa = fval(c, a, o), fb = fval(c, b, o);
    if (fa * fb > 0) return 0;
    for (int it = 0; it < 300 && fabs(b - a) > 1e-11 * fabs(b) && fb != 0; it++) {
        double u = b - fb * (b - a) / (fb - fa), fu = fval(c, u, o);
        if (fu * fb < 0) { a = b; fa = fb; } else fa /= 2;
        b = u; fb = fu;
    }
    fval(c, b, o);
    return 1;
}

/* Flash at P for a target h (which 0) or s (which 1), before the reference shift. */
static int pflash(double P, double val, const double *z, int which, st_t *o) {
    st_t b, dw, L, V;
    ctx_t c = {P, val, z, which, 0, 0};
    if (!satp(P, z, 1, &b) || !satp(P, z, 2, &dw)) return solve(&c, 20, 3000, o);
    single(b.t, P, z, 1, &L);
    single(dw.t, P, z, 2, &V);
    double vl = which ? L.s : L.h, vv = which ? V.s : V.h;
    if (val <= vl) { c.kph = 1; return solve(&c, 20, b.t, o); }
    if (val >= vv) { c.kph = 2; return solve(&c, dw.t, 3000, o); }
    if (ncomp == 1) { mix2(&L, &V, (val - vl) / (vv - vl), o); return 1; }
    c.kph = -1;
    return solve(&c, b.t, dw.t, o);
}

/* Flash at T for a target s, before the reference shift. */
static int tsflash(double T, double val, const double *z, st_t *o) {
    st_t b, dw, L, V;
    ctx_t c = {T, val, z, 1, 0, 1};
    if (!satt(T, z, 1, &b) || !satt(T, z, 2, &dw)) return solve(&c, log(1e-6), log(1e7), o);
    single(T, b.p, z, 1, &L);
    single(T, dw.p, z, 2, &V);
    if (val >= V.s) { c.kph = 2; return solve(&c, log(1e-6), log(dw.p), o); }
    if (val <= L.s) { c.kph = 1; return solve(&c, log(b.p), log(1e7), o); }
    if (ncomp == 1) { mix2(&L, &V, (val - L.s) / (V.s - L.s), o); return 1; }
    c.kph = -1;
    return solve(&c, log(dw.p), log(b.p), o);
}

/* The composition of a call: a one-component fluid is pure whatever z holds. */
static int getx(const double *z, double *x) {
    double sum = 0;
    if (ncomp < 1) return 0;
    if (ncomp == 1) { x[0] = 1; return 1; }
    for (int i = 0; i < ncomp; i++) sum += z[i] > 0 ? z[i] : 0;
    if (sum <= 0) return 0;
    for (int i = 0; i < ncomp; i++) x[i] = (z[i] > 0 ? z[i] : 0) / sum;
    return 1;
}

/* ASHRAE reference: h = 0 and s = 0 for the saturated liquid at -40 C of composition x. */
static void shift(st_t *o, const double *x) {
    if (!refok || memcmp(refz, x, sizeof(double) * ncomp) != 0) {
        st_t b, L;
        memcpy(refz, x, sizeof(double) * ncomp);
        refok = 1; href = sref = 0;
        if (satt(233.15, x, 1, &b)) { tvprops(233.15, 1 / (b.dl * 1000), x, &L); href = L.h; sref = L.s; }
    }
    o->h -= href; o->e -= href; o->s -= sref;
}

/* A fluid or blend name as the callers pass it: directory, extension and case dropped. */
static void basename_of(const char *s, int n, char *out) {
    const char *p = s;
    int len = 0;
    for (int i = 0; i < n && s[i]; i++) if (s[i] == '/' || s[i] == '\\') p = s + i + 1;
    while (p < s + n && *p && len < 63) out[len++] = (char)toupper((unsigned char)*p++);
    while (len > 0 && out[len - 1] == ' ') len--;
    out[len] = 0;
    if (len > 4 && (!strcmp(out + len - 4, ".FLD") || !strcmp(out + len - 4, ".MIX"))) out[len - 4] = 0;
    if (!strcmp(out, "R1234ZE")) strcpy(out, "R1234ZEE");
}

static int find_comp(const char *name) {
    for (int i = 0; i < COUNT(comps); i++) if (!strcmp(comps[i].name, name)) return i;
    return -1;
}

/* Loads the '|'-separated fluid files of hfld, at most max of them. */
static int load(const char *hfld, int max) {
    char name[64];
    int n = 0, ids[NMAX];
    size_t len = strlen(hfld);
    for (size_t i = 0; i < len && n < max && n < NMAX;) {
        size_t j = i;
        while (j < len && hfld[j] != '|') j++;
        basename_of(hfld + i, (int)(j - i), name);
        if (name[0]) {
            if ((ids[n] = find_comp(name)) < 0) return 101;
            n++;
        }
        i = j + 1;
    }
    if (n == 0) return 101;
    memcpy(cid, ids, sizeof(int) * n);
    ncomp = n; refok = 0;
    return 0;
}

void SETPATHdll(const char *hpth, int ln) { (void)hpth; (void)ln; }

void SATSPLNdll(double *z, int *ierr, char *herr, int ln) { (void)z; (void)herr; (void)ln; *ierr = 0; }

void SETUPdll(int *nc, const char *hfld, const char *hfmix, const char *hrf, int *ierr, char *herr,
              int ln1, int ln2, int ln3, int ln4) {
    *ierr = load(hfld, *nc);
}

void SETFLUIDSdll(const char *hfld, int *ierr, int ln) { *ierr = load(hfld, NMAX); }

void SETMIXTUREdll(const char *hmxnme, double *z, int *ierr, int ln) {
    char name[64];
    basename_of(hmxnme, (int)strlen(hmxnme), name);
    *ierr = 101;
    for (int k = 0; k < COUNT(blends); k++) {
        const blend_t *bl = &blends[k];
        double sum = 0;
        if (strcmp(bl->name, name)) continue;
        for (int i = 0; i < bl->n; i++) {
            cid[i] = find_comp(bl->part[i]);
            z[i] = bl->mass[i] / comps[cid[i]].wm;
            sum += z[i];
        }
        for (int i = 0; i < bl->n; i++) z[i] /= sum;
        ncomp = bl->n; refok = 0; *ierr = 0;
        return;
    }
}

void SETREFdll(const char *hrf, int *ixflag, double *x0, double *h0, double *s0, double *t0, double *p0,
               int *ierr, char *herr, int ln1, int ln2) {
    double x[NMAX];
    st_t o = {0};
    *ierr = 1;
    if (!getx(x0, x)) return;
    shift(&o, x);
    *ierr = 0;
}

void WMOLdll(double *z, double *wm) {
    double x[NMAX];
    *wm = 0;
    if (getx(z, x)) for (int i = 0; i < ncomp; i++) *wm += x[i] * comps[cid[i]].wm;
}

void CRITPdll(double *z, double *tc, double *pc, double *dc, int *ierr, char *herr, int ln) {
    double x[NMAX];
    *ierr = 1;
    if (!getx(z, x)) return;
    *tc = *pc = 0;
    for (int i = 0; i < ncomp; i++) { *tc += x[i] * comps[cid[i]].tc; *pc += x[i] * comps[cid[i]].pc; }
    *dc = *pc / (0.3074 * RG * *tc);
    *ierr = 0;
}

static void put(const st_t *o, double *d, double *dl, double *dv, double *x, double *y, double *q,
                double *e, double *h, double *s, double *cv, double *cp, double *w) {
    *d = o->d; *dl = o->dl; *dv = o->dv; *q = o->q; *e = o->e; *h = o->h; *s = o->s;
    *cv = o->cv; *cp = o->cp; *w = o->w;
    memcpy(x, o->x, sizeof(double) * ncomp);
    memcpy(y, o->y, sizeof(double) * ncomp);
}

void SATTdll(double *t, double *z, int *kph, double *p, double *dl, double *dv, double *x, double *y,
             int *ierr, char *herr, int ln) {
    double zz[NMAX];
    st_t o;
    *ierr = 1;
    if (!getx(z, zz) || !satt(*t, zz, *kph == 2 ? 2 : 1, &o)) return;
    *p = o.p; *dl = o.dl; *dv = o.dv;
    memcpy(x, o.x, sizeof(double) * ncomp);
    memcpy(y, o.y, sizeof(double) * ncomp);
    *ierr = 0;
}

void SATPdll(double *p, double *z, int *kph, double *t, double *dl, double *dv, double *x, double *y,
             int *ierr, char *herr, int ln) {
    double zz[NMAX];
    st_t o;
    *ierr = 1;
    if (!getx(z, zz) || !satp(*p, zz, *kph == 2 ? 2 : 1, &o)) return;
    *t = o.t; *dl = o.dl; *dv = o.dv;
    memcpy(x, o.x, sizeof(double) * ncomp);
    memcpy(y, o.y, sizeof(double) * ncomp);
    *ierr = 0;
}

void TPFLSHdll(double *t, double *p, double *z, double *d, double *dl, double *dv, double *x, double *y,
               double *q, double *e, double *h, double *s, double *cv, double *cp, double *w,
               int *ierr, char *herr, int ln) {
    double zz[NMAX];
    st_t o;
    *ierr = 1;
    if (!getx(z, zz) || *t <= 0 || *p <= 0) return;
    tpflash(*t, *p, zz, &o);
    shift(&o, zz);
    put(&o, d, dl, dv, x, y, q, e, h, s, cv, cp, w);
    *ierr = 0;
}

void PHFLSHdll(double *p, double *h, double *z, double *t, double *d, double *dl, double *dv, double *x,
               double *y, double *q, double *e, double *s, double *cv, double *cp, double *w,
               int *ierr, char *herr, int ln) {
    double zz[NMAX], hh;
    st_t o, r = {0};
    *ierr = 1;
    if (!getx(z, zz) || *p <= 0) return;
    shift(&r, zz);
    if (!pflash(*p, *h - r.h, zz, 0, &o)) return;
    shift(&o, zz);
    put(&o, d, dl, dv, x, y, q, e, &hh, s, cv, cp, w);
    *t = o.t;
    *ierr = 0;
}

void PSFLSHdll(double *p, double *s, double *z, double *t, double *d, double *dl, double *dv, double *x,
               double *y, double *q, double *e, double *h, double *cv, double *cp, double *w,
               int *ierr, char *herr, int ln) {
    double zz[NMAX], ss;
    st_t o, r = {0};
    *ierr = 1;
    if (!getx(z, zz) || *p <= 0) return;
    shift(&r, zz);
    if (!pflash(*p, *s - r.s, zz, 1, &o)) return;
    shift(&o, zz);
    put(&o, d, dl, dv, x, y, q, e, h, &ss, cv, cp, w);
    *t = o.t;
    *ierr = 0;
}

void TSFLSHdll(double *t, double *s, double *z, int *kr, double *p, double *d, double *dl, double *dv,
               double *x, double *y, double *q, double *e, double *h, double *cv, double *cp, double *w,
               int *ierr, char *herr, int ln) {
    double zz[NMAX], ss;
    st_t o, r = {0};
    *ierr = 1;
    if (!getx(z, zz) || *t <= 0) return;
    shift(&r, zz);
    if (!tsflash(*t, *s - r.s, zz, &o)) return;
    shift(&o, zz);
    put(&o, d, dl, dv, x, y, q, e, h, &ss, cv, cp, w);
    *p = o.p;
    *ierr = 0;
}

void THERMdll(double *t, double *d, double *z, double *p, double *e, double *h, double *s, double *cv,
              double *cp, double *w, double *hjt) {
    double zz[NMAX];
    st_t o;
    if (!getx(z, zz) || *t <= 0 || *d <= 0) return;
    tvprops(*t, 1 / (*d * 1000), zz, &o);
    shift(&o, zz);
    *p = o.p; *e = o.e; *h = o.h; *s = o.s; *cv = o.cv; *cp = o.cp; *w = o.w; *hjt = o.hjt;
}

void TPRHOdll(double *t, double *p, double *z, int *kph, int *kguess, double *d, int *ierr, char *herr, int ln) {
    double zz[NMAX];
    st_t o;
    *ierr = 1;
    if (!getx(z, zz) || *t <= 0 || *p <= 0) return;
    single(*t, *p, zz, *kph == 1 ? 1 : 2, &o);
    *d = o.d;
    *ierr = 0;
}

void ENTHALdll(double *t, double *d, double *z, double *h) {
    double zz[NMAX];
    st_t o;
    if (!getx(z, zz) || *t <= 0 || *d <= 0) return;
    tvprops(*t, 1 / (*d * 1000), zz, &o);
    shift(&o, zz);
    *h = o.h;
}

void ENTROdll(double *t, double *d, double *z, double *s) {
    double zz[NMAX];
    st_t o;
    if (!getx(z, zz) || *t <= 0 || *d <= 0) return;
    tvprops(*t, 1 / (*d * 1000), zz, &o);
    shift(&o, zz);
    *s = o.s;
}
